''' <summary>
''' Asynchronously decides on conflicting bookings, returning an outcome and the chosen bookings.
''' </summary>
Public Delegate Function ResolveConflictsCallback(conflicts As List(Of Booking)) As Task(Of (ExistingBookings.DialogOutcome, List(Of Booking)))
