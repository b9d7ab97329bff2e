' Supplies the hand-written halves of the ObjectType, ObjectUse and OrderType partial classes. It
' gives each class its display text and gives ObjectType an ordering. It also fills in the
' validation, delete and save hooks, which here all return True and do nothing else.
Option Explicit On
Option Infer Off
Option Strict On

Partial Public Class ObjectType

#Region " ToString "

     ''' <summary>
     ''' Joins DesType and Desc with " - ". For example, "Mulde" and "10m3" give "Mulde - 10m3",
     ''' while a blank or whitespace-only Desc gives just "Mulde".
     ''' </summary>
     Public Overrides Function ToString() As String
          Dim b As New System.Text.StringBuilder
          b.Append(DesType)
          If Not String.IsNullOrWhiteSpace(Desc) Then
               ' When DesType added nothing, the separator is skipped, so a Desc of "10m3" on its
               ' own gives "10m3" with no leading dash.
               If b.Length > 0 Then b.Append(" - ")
               b.Append(Desc)
          End If
          Return b.ToString
     End Function
#End Region

#Region " Validate "
     ''' <summary>
     ''' Accepts every ObjectType, because no field rule is checked here.
     ''' </summary>
     Protected Overloads Overrides Function Validating() As Boolean
          Return True
     End Function
#End Region

#Region " DeleteFromDalParts "
     ''' <summary>
     ''' Returns True without touching ObjectItems or any other related rows.
     ''' </summary>
     Protected Overrides Function DeleteReferenceData() As Boolean
          Return True
     End Function

#End Region

#Region " Save "
     ''' <summary>
     ''' Ermöglicht die Verarbeitung von referenzierten Objekten (1:1/1:M)
     ''' </summary>
     ''' <returns></returns>
     ''' <remarks></remarks>
     Protected Overrides Function SaveReferenceData() As Boolean
          Return True
     End Function
#End Region

#Region "Sort "
     ''' <summary>
     ''' Nothing also fails the TryCast, so this overload throws for it, while the typed overload
     ''' returns 1.
     ''' </summary>
     Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
          Dim ent As ObjectType = TryCast(obj, ObjectType)
          If ent Is Nothing Then Throw New System.ArgumentException("Object is not a ObjectType")
          Return CompareTo(ent)
     End Function
     Public Function CompareTo(other As ObjectType) As Integer Implements IComparable(Of ObjectType).CompareTo
          ' Returning 1 here places a Nothing argument before any real item.
          If other Is Nothing Then Return 1
          ' Items with a blank DesType sort before those with one. When both are blank the Keys are
          ' compared; otherwise the strings are, using culture-sensitive String.CompareTo.
          Dim thisBlank As Boolean = String.IsNullOrWhiteSpace(DesType)
          Dim otherBlank As Boolean = String.IsNullOrWhiteSpace(other.DesType)
          ' For example, a blank DesType compared with "Bio" returns -1, so the blank item comes
          ' first.
          If thisBlank <> otherBlank Then Return If(thisBlank, -1, 1)
          If Not thisBlank Then
               Return DesType.CompareTo(other.DesType)
          Else
               ' Two items with blank types still get a repeatable order from their Guid keys.
               Return Key.CompareTo(other.Key)
          End If
     End Function


#End Region

End Class
Partial Public Class ObjectUse

#Region " ToString "

     ''' <summary>
     ''' The display text is the code alone; UseDesc is not included.
     ''' </summary>
     Public Overrides Function ToString() As String
          Return UseCode
     End Function
#End Region

#Region " Validate "

     ''' <summary>
     ''' As with ObjectType, the validation, delete and save hooks of ObjectUse report success
     ''' without doing any work.
     ''' </summary>
     Protected Overrides Function Validating() As Boolean
          Return True
     End Function

#End Region

#Region " DeleteFromDalParts "
     Protected Overrides Function DeleteReferenceData() As Boolean
          Return True
     End Function
#End Region

#Region " Save "
     ''' <summary>
     ''' Ermöglicht die Verarbeitung von referenzierten Objekten (1:1/1:M)
     ''' </summary>
     ''' <returns></returns>
     ''' <remarks></remarks>
     Protected Overrides Function SaveReferenceData() As Boolean
          Return True
     End Function
#End Region

End Class
Partial Public Class OrderType

#Region " ToString "

     ''' <summary>
     ''' The display text is the Name field alone; Desc and IsActiv are not shown.
     ''' </summary>
     Public Overrides Function ToString() As String
          Return Name
     End Function

#End Region

#Region " Validate "

     Protected Overrides Function Validating() As Boolean
          Return True
     End Function

#End Region

#Region " DeleteFromDalParts "
     Protected Overrides Function DeleteReferenceData() As Boolean
          Return True
     End Function
#End Region

#Region " Save "
     ''' <summary>
     ''' Ermöglicht die Verarbeitung von referenzierten Objekten (1:1/1:M)
     ''' </summary>
     ''' <returns></returns>
     ''' <remarks></remarks>
     Protected Overrides Function SaveReferenceData() As Boolean
          Return True
     End Function
#End Region

End Class
