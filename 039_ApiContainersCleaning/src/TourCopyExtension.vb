' Clones an address-tour entry into a given list by reflection. CopyTour adds a fresh item and
' mutes its change and list events. It copies every readable instance property, public or not,
' onto the same-named writable property, skipping IsActive. It then duplicates each child link
' through CopyContToAdrTour, saves, and unmutes. Each child copy is repointed at the new entry's
' key.
Imports System.Reflection
Imports Api.Parts
Imports Ixtelix.Core

Module TourCopyExtension
    ''' <summary>
    ''' Includes non-public instance properties, so state not exposed publicly is copied as well.
    ''' </summary>
    Private ReadOnly bindingFlagForCopy As BindingFlags = BindingFlags.Instance _
                                                       Or BindingFlags.Public Or BindingFlags.NonPublic

    <System.Runtime.CompilerServices.Extension>
    Friend Function CopyTour(tour As ToursAdr, toursList As ToursAdrs) As ToursAdr
        If tour Is Nothing Then Throw New ArgumentNullException("tour")

        Dim newTour As ToursAdr = toursList.AddNew()
        newTour.RaiseChangeEvents = False
        newTour.ContToAdrTours.RaiseListChangedEvents = False
        newTour.ContToAdrTours.RaiseChangeEvents = False

        For Each pRead As PropertyInfo In tour.[GetType]().GetProperties(bindingFlagForCopy)
            ' IsActive keeps whatever AddNew gave the new item; the name match ignores case.
            If String.Equals(pRead.Name, "IsActive", StringComparison.CurrentCultureIgnoreCase) Then Continue For

            Dim pWrite As PropertyInfo = newTour.[GetType]().[GetProperty](pRead.Name, bindingFlagForCopy)

            If pWrite IsNot Nothing AndAlso pWrite.CanWrite Then
                pWrite.SetValue(newTour, pRead.GetValue(tour))
            End If
        Next pRead
        For Each itm As ContToAdrTour In tour.ContToAdrTours
            CopyContToAdrTour(itm, newTour)
        Next itm

        ' The save happens while events are still muted; they are switched back on only
        ' afterwards.
        newTour.Save(False)
        newTour.RaiseChangeEvents = True
        newTour.ContToAdrTours.RaiseListChangedEvents = True
        newTour.ContToAdrTours.RaiseChangeEvents = True

        Return newTour
    End Function

    Private Sub CopyContToAdrTour(contToAdrTour As ContToAdrTour, tour As ToursAdr)
        If contToAdrTour Is Nothing Then Throw New ArgumentNullException("contToAdrTour")
        If tour Is Nothing Then Throw New ArgumentNullException("tour")

        Dim copy As ContToAdrTour = tour.ContToAdrTours.AddNew()
        copy.RaiseChangeEvents = False

        For Each pRead As PropertyInfo In contToAdrTour.[GetType]().GetProperties(bindingFlagForCopy)
            Dim pWrite As PropertyInfo = copy.[GetType]().[GetProperty](pRead.Name, bindingFlagForCopy)

            If pWrite IsNot Nothing AndAlso pWrite.CanWrite Then
                pWrite.SetValue(copy, pRead.GetValue(contToAdrTour))
            End If
        Next pRead
        ' Set after the reflection loop so it overrides the value copied from the source, tying
        ' the duplicate to the new entry rather than the original.
        copy.TourAdrKey = tour.Key
        ' Unlike CopyTour, events are restored before this save rather than after it.
        copy.RaiseChangeEvents = True
        copy.Save(False)
    End Sub
End Module
