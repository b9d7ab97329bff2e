' Handles a parameter set for invoices and other documents, centred on handing out sequential
' document, invoice and account numbers. Each number kind has a range (start, end, current) that
' comes either from this row's own columns or from a linked central counter (Doc, Inv, Acc).
' GetNextNumber reads that range, takes the highest used number from a cached list, and may drop
' back to the first gap in a second cached list. It then steps past any number already present
' locally or on the server, adding each hit to both caches. Property-change hooks keep exactly one
' row marked as default and keep the ranges consistent.
Imports Api.Common
Imports Api.Financial
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.Windows

<DisplayName("Fakturen / Dokumente Parameter")>
<Description("Tabelle: tblDocParams. Used as parameter set for different docs mainly also for invoicing docs with different parameter sets")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDocParams", DataTableName:="DocParams", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Partial Public Class DocParam
    Inherits DataRowObject(Of InvoiceManager)
    Implements IVatConvertion

    ''' <summary>
    ''' Default row as it stood just before IsDefaultParam changed, captured in OnPropertyChanging
    ''' so OnPropertyChanged can restore it when this row is unticked.
    ''' </summary>
    Private oldDefaultParam As DocParam
    Private _IsSelectedForConvertion As Boolean

    ''' <summary>
    ''' Shared by all instances, so while OnlyOneDefaultParam flips IsDefaultParam on other rows,
    ''' their own change hooks do not start another default check.
    ''' </summary>
    Private Shared checkDefaultParamInProgress As Boolean
    Private appSettingsMngr As Api.AppSettings.AppSettingsManager
    ''' <summary>
    ''' Per-kind caches of used numbers, filled lazily by GetUsedNumbers with False. GetNextNumber
    ''' takes their maximum as the base to count up from.
    ''' </summary>
    Private usedDocNbrsExist As List(Of Integer)
    Private usedInvNbrsExist As List(Of Integer)
    Private usedAccNbrsExist As List(Of Integer)

    ''' <summary>
    ''' Per-kind caches filled by GetUsedNumbers with True. GetSkippedNumber searches them for the
    ''' lowest missing number.
    ''' </summary>
    Private usedDocNbrs As List(Of Integer)
    Private usedInvNbrs As List(Of Integer)
    Private usedAccNbrs As List(Of Integer)
#Region "Constructor"

    Public Sub New()
    End Sub

#End Region 'Constructor

    ''' <summary>
    ''' Combines the two stored flags into one value. If both flags are set, Weight wins. Setting
    ''' None clears both.
    ''' </summary>
    Public Property DockFeeBy As DockFeeBy
        Get
            If DockFeeByWheight Then
                Return DockFeeBy.Weight
            ElseIf DockFeeByObject Then
                Return DockFeeBy.Object
            Else
                Return DockFeeBy.None
            End If
        End Get
        Set(value As DockFeeBy)
            ' Compares against the value derived from the flags, so the change notifications fire
            ' only on a real change.
            If Me.DockFeeBy <> value Then
                Me.OnPropertyChanging("DockFeeBy")

                Select Case value
                    Case DockFeeBy.Weight
                        DockFeeByWheight = True
                        DockFeeByObject = False
                    Case DockFeeBy.Object
                        DockFeeByWheight = False
                        DockFeeByObject = True
                    Case Else
                        DockFeeByWheight = False
                        DockFeeByObject = False
                End Select

                Me.OnPropertyChanged("DockFeeBy")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing when AdditionsVat is not a Tax instance, for example when it is unset.
    ''' </summary>
    Friend ReadOnly Property InvAddTax As Tax
        Get
            Return TryCast(Me.AdditionsVat, Tax)
        End Get
    End Property

    Friend ReadOnly Property InvDeductionTax As Tax
        Get
            Return TryCast(Me.DeductionsVat, Tax)
        End Get
    End Property

#Region "Methods"

    Public Overrides Function ToString() As String
        Return Me.ParamName
    End Function

#Region "Numbers handling"

    ''' <summary>
    ''' Returns False only when the key is empty and both start and end are zero. Any one of them
    ''' being set counts as a configured account range.
    ''' </summary>
    Public Function CheckAccRanges() As Boolean
        If Me.AccNbrKey = Guid.Empty AndAlso Me.AccNbrStart = 0 AndAlso Me.AccNbrEnd = 0 Then
            Return False
        End If

        Return True
    End Function

#Region "General numbers"

    ''' <summary>
    ''' Returns Nothing when auto-numbering is off for the kind. If the computed number falls
    ''' outside start..end, it is still returned; the message only warns about it.
    ''' </summary>
    Public Function GetNextNumber(searchBy As DocSearchBy, Optional showErrorMessage As Boolean = True, Optional dontLookForGaps As Boolean = False) As String
        If Me.IsAutoNumberActive(searchBy) = False Then
            Return Nothing
        End If

        Dim startNbr As Integer = Me.GetStartNbr(searchBy)
        Dim endNbr As Integer = Me.GetEndNbr(searchBy)
        Dim currentNbr As Integer = Me.GetCurrentNbr(searchBy)

        Dim resultNr As Integer

        ' A stored current of zero means nothing has been issued yet. A current outside the range
        ' restarts from the start. Example: range 1000–1999 with current 2500 counts on from 1000.
        If currentNbr = 0 Then
            resultNr = Me.GetNextNumber(searchBy, startNbr, dontLookForGaps)
        ElseIf startNbr <= currentNbr AndAlso currentNbr <= endNbr Then
            resultNr = Me.GetNextNumber(searchBy, currentNbr, dontLookForGaps)
        Else
            resultNr = Me.GetNextNumber(searchBy, startNbr, dontLookForGaps)
        End If

        If showErrorMessage Then
            If startNbr > resultNr OrElse resultNr > endNbr Then
                ShowError(
                    $"The newly generated Number ""{resultNr}"" is not contained in the range specified by the Document Parameter.",
                    "Generated Number is outside of the valid range")
            End If
        End If

        Return resultNr.ToString()
    End Function

    ''' <summary>
    ''' Der Algorithmus soll zuerst feststellen, was die grösste vergeben Zahl ist, und diese dann um eins erhöhen (1000 -> 1001)
    ''' die höchste Zahl soll bei jeder Aktion neu erfasst werden und dürfen nion gehopt sein(max (Liste mit Zahlen)) 
    ''' im Falle dass die aktuelle ZiffernFolge größer als 1000 ist, soll halt 1001 + 1 als neue RngNbr verglichen werden
    ''' so lange wird incrementiert, bis ein REcord gefunden wird
    ''' falls ein Record mit der Listgeerstellten Zahl existiert, wird Liste um dieser erweitert und do loop wiederholt
    ''' </summary>
    Private Function GetNextNumber(searchBy As DocSearchBy, currentNbr As Integer, dontLookForGaps As Boolean) As Integer
        ' Example: used list [1000, 1001, 1003, 1010] with current 1005. The maximum 1010 gives
        ' 1011. The gap list [1000, 1001, 1003] then yields 1002, which replaces it unless
        ' dontLookForGaps is set.
        Dim nextNbr As Integer = currentNbr
        Dim usedNumbers As List(Of Integer) = Me.GetUsedNbrsExists(searchBy, False)

        If usedNumbers.Count > 0 Then
            ' The maximum is raised to currentNbr, so the result is never lower than the stored
            ' counter unless a gap is chosen.
            nextNbr = usedNumbers.Max()
            If nextNbr < currentNbr Then
                nextNbr = currentNbr
            End If
        End If

        nextNbr += 1

        If dontLookForGaps Then
            GoTo LookNotExists
        End If

        ' A gap replaces the counted-up number even when it lies below currentNbr. A return of -1
        ' (no gap) keeps the counted number.
        Dim skippedNumber As Integer = Me.GetSkippedNumber(searchBy)
        If skippedNumber > 0 Then
            nextNbr = skippedNumber
        End If

        GoTo LookNotExists

' Reached when the candidate is taken. It is recorded in both caches, so later calls in this
' session skip it without asking the data source again.
LookExists:
        Me.AddNumber2UsedExists(searchBy, nextNbr)
        Me.AddNumber2UsedGaps(searchBy, nextNbr)
        nextNbr += 1

' Checks the local data first, then the server. The loop ends only at a number found in neither
' place.
LookNotExists:
        If Me.ExistsNumber(searchBy, nextNbr.ToString(), False) = True Then
            GoTo LookExists
        Else
            If Me.ExistsNumberServer(searchBy, nextNbr.ToString()) = True Then
                'Add valid numbers to List anyhow
                Me.AddNumber2UsedExists(searchBy, nextNbr)
                Me.AddNumber2UsedGaps(searchBy, nextNbr)
                nextNbr += 1
                GoTo LookNotExists
            End If
        End If

        ' Result is not written back here; storing it as the current number is done separately
        ' through SaveCurrentUsedNumber.
        Return nextNbr
    End Function

    ''' <summary>
    ''' Inclusive check against the range of the given kind. When no range source applies, both
    ''' bounds are -1.
    ''' </summary>
    Friend Function WithinNumberRange(searchBy As DocSearchBy, ByVal number As String) As Boolean
        Dim startNbr As Integer = Me.GetStartNbr(searchBy)
        Dim endNbr As Integer = Me.GetEndNbr(searchBy)

        Return Me.WithinRange(number, startNbr, endNbr)
    End Function

    Public Function IsAutoNumberActive(searchBy As DocSearchBy) As Boolean
        Select Case searchBy
            Case DocSearchBy.DocNbr
                Return Not Me.DocNbrManual
            Case DocSearchBy.InvNbr
                Return Not Me.InvNbrManual
            Case DocSearchBy.AccNbr
                ' Account numbers are opt-in, unlike document and invoice numbers, which are
                ' automatic unless marked manual.
                Return Me.UseAccNbr OrElse Me.AccNbrCentral
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select
    End Function

    ''' <summary>
    ''' Syncs all three stored counters with the last used numbers. resetLists is passed down to
    ''' GetLastUsedNumber for each kind.
    ''' </summary>
    Public Sub CheckActualNumbers(Optional resetLists As Boolean = False)
        Me.CheckActualDocNr(resetLists)
        Me.CheckActualInvNr(resetLists)
        Me.CheckActualAccNr(resetLists)
    End Sub

    ''' <summary>
    ''' Stores the last used number of its kind as the current number and returns it. The invoice
    ''' and account variants below follow the same pattern.
    ''' </summary>
    Private Function CheckActualDocNr(Optional resetList As Boolean = False) As Integer
        Dim lastUsedNbr = Me.GetLastUsedNumber(DocSearchBy.DocNbr, resetList)

        Me.SaveCurrentUsedNumber(DocSearchBy.DocNbr, lastUsedNbr)

        Return lastUsedNbr
    End Function

    Private Function CheckActualInvNr(Optional resetList As Boolean = False) As Integer
        Dim lastUsedNbr = Me.GetLastUsedNumber(DocSearchBy.InvNbr, resetList)

        Me.SaveCurrentUsedNumber(DocSearchBy.InvNbr, lastUsedNbr)

        Return lastUsedNbr
    End Function

    Private Function CheckActualAccNr(Optional resetList As Boolean = False) As Integer
        Dim highestNbr = Me.GetLastUsedNumber(DocSearchBy.AccNbr, resetList)

        Me.SaveCurrentUsedNumber(DocSearchBy.AccNbr, highestNbr)

        Return highestNbr
    End Function

    ''' <summary>
    ''' Only moves the counter forward. Example: with current 1010, "1005" is ignored and "1012" is
    ''' saved. A blank string is ignored.
    ''' </summary>
    Friend Sub SaveCurrentUsedNumber(searchBy As DocSearchBy, number As String)
        If String.IsNullOrWhiteSpace(number) OrElse Me.GetCurrentNbr(searchBy) > CInt(number) Then
            Return
        End If

        Me.SaveCurrentUsedNumber(searchBy, CInt(number))
    End Sub

    Private Sub SaveCurrentUsedNumber(searchBy As DocSearchBy, number As Integer)
        ' Zero or negative falls back to the start number. If no range source applies, the start
        ' is -1 and nothing is saved.
        If number <= 0 Then
            number = Me.GetStartNbr(searchBy)
            If number < 0 Then
                Return
            End If
        End If

        ' The central counter is written and saved when the central flag is set and linked.
        ' Otherwise the row's own actual column is written when its Use flag is set. The row
        ' itself is saved in every valid case.
        Select Case searchBy
            Case DocSearchBy.DocNbr
                If Me.DocNbrCentral AndAlso Me.Doc IsNot Nothing Then
                    'useDoc
                    Me.Doc.CurrentNbr = number
                    Me.Doc.Save(False)
                ElseIf Me.UseDocNbr Then
                    Me.DocNbrActual = number
                End If

                Me.Save(False)
            Case DocSearchBy.InvNbr
                If Me.InvNbrCentral AndAlso Me.Inv IsNot Nothing Then
                    Me.Inv.CurrentNbr = number
                    Me.Inv.Save(False)
                ElseIf Me.UseInvNbr Then
                    Me.InvNbrActual = number
                End If

                Me.Save(False)
            Case DocSearchBy.AccNbr
                If Me.AccNbrCentral AndAlso Me.Acc IsNot Nothing Then
                    Me.Acc.CurrentNbr = number
                    Me.Acc.Save(False)
                ElseIf Me.UseAccNbr Then
                    Me.AccNbrActual = number
                End If

                Me.Save(False)
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select
    End Sub

    ''' <summary>
    ''' The row's own columns take precedence over the central counter. A null start column reads as
    ''' 0.
    ''' </summary>
    Friend Function GetStartNbr(searchIn As DocSearchBy) As Integer
        Select Case searchIn
            Case DocSearchBy.DocNbr
                If Me.UseDocNbr Then
                    Return Me.DocNbrStart.GetValueOrDefault()
                ElseIf Me.DocNbrCentral AndAlso Me.Doc IsNot Nothing Then
                    Return Me.Doc.StartNbr
                End If
            Case DocSearchBy.InvNbr
                If Me.UseInvNbr Then
                    Return Me.InvNbrStart.GetValueOrDefault()
                ElseIf Me.InvNbrCentral AndAlso Me.Inv IsNot Nothing Then
                    Return Me.Inv.StartNbr
                End If
            Case DocSearchBy.AccNbr
                If Me.UseAccNbr Then
                    Return Me.AccNbrStart.GetValueOrDefault()
                ElseIf Me.AccNbrCentral AndAlso Me.Acc IsNot Nothing Then
                    Return Me.Acc.StartNbr
                End If
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select

        ' Reached when neither the own columns nor a linked central counter apply. Callers treat
        ' -1 as "no range".
        Return -1
    End Function

    Friend Function GetEndNbr(searchIn As DocSearchBy) As Integer
        Select Case searchIn
            Case DocSearchBy.DocNbr
                If Me.UseDocNbr Then
                    Return Me.DocNbrEnd.GetValueOrDefault()
                ElseIf Me.DocNbrCentral AndAlso Me.Doc IsNot Nothing Then
                    Return Me.Doc.EndNbr
                End If
            Case DocSearchBy.InvNbr
                If Me.UseInvNbr Then
                    Return Me.InvNbrEnd.GetValueOrDefault()
                ElseIf Me.InvNbrCentral AndAlso Me.Inv IsNot Nothing Then
                    Return Me.Inv.EndNbr
                End If
            Case DocSearchBy.AccNbr
                If Me.UseAccNbr Then
                    Return Me.AccNbrEnd.GetValueOrDefault()
                ElseIf Me.AccNbrCentral AndAlso Me.Acc IsNot Nothing Then
                    Return Me.Acc.EndNbr
                End If
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select

        Return -1
    End Function

    Friend Function GetCurrentNbr(searchIn As DocSearchBy) As Integer
        Select Case searchIn
            Case DocSearchBy.DocNbr
                If Me.UseDocNbr Then
                    Return Me.DocNbrActual.GetValueOrDefault()
                ElseIf Me.DocNbrCentral AndAlso Me.Doc IsNot Nothing Then
                    Return Me.Doc.CurrentNbr
                End If
            Case DocSearchBy.InvNbr
                If Me.UseInvNbr Then
                    Return Me.InvNbrActual.GetValueOrDefault()
                ElseIf Me.InvNbrCentral AndAlso Me.Inv IsNot Nothing Then
                    Return Me.Inv.CurrentNbr
                End If
            Case DocSearchBy.AccNbr
                If Me.UseAccNbr Then
                    Return Me.AccNbrActual.GetValueOrDefault()
                ElseIf Me.AccNbrCentral AndAlso Me.Acc IsNot Nothing Then
                    Return Me.Acc.CurrentNbr
                End If
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select

        Return -1
    End Function

#End Region 'General numbers

#Region "Check numbers exists"

    ''' <summary>
    ''' resetList forces a reload from GetUsedNumbers. The cached list is sorted on every call,
    ''' including the number appended by AddNumber2UsedExists.
    ''' </summary>
    Friend Function GetUsedNbrsExists(searchBy As DocSearchBy, resetList As Boolean) As List(Of Integer)
        Select Case searchBy
            Case DocSearchBy.DocNbr
                If resetList Then
                    Me.usedDocNbrsExist = Nothing
                End If
                If Me.usedDocNbrsExist Is Nothing Then
                    Me.usedDocNbrsExist = Me.GetUsedNumbers(searchBy, False)
                End If

                Me.usedDocNbrsExist.Sort()

                Return Me.usedDocNbrsExist
            Case DocSearchBy.InvNbr
                If resetList Then
                    Me.usedInvNbrsExist = Nothing
                End If
                If Me.usedInvNbrsExist Is Nothing Then
                    Me.usedInvNbrsExist = Me.GetUsedNumbers(searchBy, False)
                End If

                Me.usedInvNbrsExist.Sort()

                Return Me.usedInvNbrsExist
            Case DocSearchBy.AccNbr
                If resetList Then
                    Me.usedAccNbrsExist = Nothing
                End If
                If Me.usedAccNbrsExist Is Nothing Then
                    Me.usedAccNbrsExist = Me.GetUsedNumbers(searchBy, False)
                End If

                Me.usedAccNbrsExist.Sort()

                Return Me.usedAccNbrsExist
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select
    End Function

    ''' <summary>
    ''' Does nothing while the cache is still unloaded, so the first GetUsedNbrsExists call remains
    ''' the one that loads it. Duplicates are not added.
    ''' </summary>
    Private Sub AddNumber2UsedExists(searchBy As DocSearchBy, number As Integer)
        Select Case searchBy
            Case DocSearchBy.DocNbr
                If Me.usedDocNbrsExist IsNot Nothing AndAlso Me.usedDocNbrsExist.Contains(number) = False Then
                    Me.usedDocNbrsExist.Add(number)
                End If
            Case DocSearchBy.InvNbr
                If Me.usedInvNbrsExist IsNot Nothing AndAlso Me.usedInvNbrsExist.Contains(number) = False Then
                    Me.usedInvNbrsExist.Add(number)
                End If
            Case DocSearchBy.AccNbr
                If Me.usedAccNbrsExist IsNot Nothing AndAlso Me.usedAccNbrsExist.Contains(number) = False Then
                    Me.usedAccNbrsExist.Add(number)
                End If
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select
    End Sub

#End Region 'Check numbers

#Region "Generate new numbers, gaps skipping"

    ''' <summary>
    ''' Same lazy loading as GetUsedNbrsExists, but without a reset option and without sorting;
    ''' GetSkippedNumber sorts the list itself.
    ''' </summary>
    Friend Function GetUsedNbrsGaps(searchBy As DocSearchBy) As List(Of Integer)
        Select Case searchBy
            Case DocSearchBy.DocNbr
                If Me.usedDocNbrs Is Nothing Then
                    Me.usedDocNbrs = Me.GetUsedNumbers(searchBy, True)
                End If

                Return Me.usedDocNbrs
            Case DocSearchBy.InvNbr
                If Me.usedInvNbrs Is Nothing Then
                    Me.usedInvNbrs = Me.GetUsedNumbers(searchBy, True)
                End If

                Return Me.usedInvNbrs
            Case DocSearchBy.AccNbr
                If Me.usedAccNbrs Is Nothing Then
                    Me.usedAccNbrs = Me.GetUsedNumbers(searchBy, True)
                End If

                Return Me.usedAccNbrs
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select
    End Function

    ''' <summary>
    ''' Does nothing until the gap cache is loaded, and never adds a duplicate.
    ''' </summary>
    Private Sub AddNumber2UsedGaps(searchBy As DocSearchBy, number As Integer)
        '' Genau gleich, wie 2Exists
        Select Case searchBy
            Case DocSearchBy.DocNbr
                If Me.usedDocNbrs IsNot Nothing AndAlso Me.usedDocNbrs.Contains(number) = False Then
                    Me.usedDocNbrs.Add(number)
                End If
            Case DocSearchBy.InvNbr
                If Me.usedInvNbrs IsNot Nothing AndAlso Me.usedInvNbrs.Contains(number) = False Then
                    Me.usedInvNbrs.Add(number)
                End If
            Case DocSearchBy.AccNbr
                If Me.usedAccNbrs IsNot Nothing AndAlso Me.usedAccNbrs.Contains(number) = False Then
                    Me.usedAccNbrs.Add(number)
                End If
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select
    End Sub

#End Region 'Generate new numbers, gaps skipping

    Private Function WithinRange(number As String, StartNbr As Integer, EndNbr As Integer) As Boolean
        ' A blank value is checked as 0. It is therefore outside any range that starts above zero.
        If String.IsNullOrWhiteSpace(number) Then
            number = "0"
        End If

        Dim resultNbr As Integer = CInt(number)

        If resultNbr >= StartNbr AndAlso resultNbr <= EndNbr Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' An unknown kind returns -1 here instead of throwing, unlike the sibling methods.
    ''' </summary>
    Private Function GetSkippedNumber(searchIn As DocSearchBy) As Integer
        Select Case searchIn
            Case DocSearchBy.DocNbr
                If Me.usedDocNbrs Is Nothing Then
                    Me.usedDocNbrs = Me.GetUsedNbrsGaps(DocSearchBy.DocNbr)
                End If

                Return GetSkippedNumber(Me.usedDocNbrs)
            Case DocSearchBy.InvNbr
                If Me.usedInvNbrs Is Nothing Then
                    Me.usedInvNbrs = Me.GetUsedNbrsGaps(DocSearchBy.InvNbr)
                End If

                Return GetSkippedNumber(Me.usedInvNbrs)
            Case DocSearchBy.AccNbr
                If Me.usedAccNbrs Is Nothing Then
                    Me.usedAccNbrs = Me.GetUsedNbrsGaps(DocSearchBy.AccNbr)
                End If

                Return GetSkippedNumber(Me.usedAccNbrs)
            Case Else
        End Select

        Return -1
    End Function

    ''' <summary>
    ''' Returns the first integer missing between the smallest and largest entries, or -1 if the run
    ''' has no holes. Example: [5, 6, 8] gives 7; [5, 6, 7] gives -1.
    ''' </summary>
    Private Shared Function GetSkippedNumber(numberArr As List(Of Integer)) As Integer
        If numberArr Is Nothing Then
            Throw New ArgumentNullException("numberArr")
        End If

        If numberArr.Count = 0 Then
            Return -1
        End If

        ' Sorts the cached list in place, so the shared cache is ordered after this call.
        numberArr.Sort()

        Dim currentNumber As Integer = numberArr.Min

        ' currentNumber is the value expected at each position. The first entry that exceeds it
        ' reveals the hole.
        For Each number In numberArr
            If number > currentNumber Then
                Return currentNumber
            End If

            currentNumber += 1
        Next

        Return -1
    End Function

#End Region 'Numbers handling

    ''' <summary>
    ''' Captures the current default row before the change lands, because afterwards the collection
    ''' may no longer show which row held it.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanging(ByVal propertyName As String)
        MyBase.OnPropertyChanging(propertyName)

        Select Case propertyName
            Case "IsDefaultParam"
                If Me.Manager IsNot Nothing AndAlso checkDefaultParamInProgress = False Then
                    Me.oldDefaultParam = Me.Manager.DocParams.Where(Function(itm) itm.IsDefaultParam).FirstOrDefault()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Dependent fields are adjusted before the base notification is raised, so listeners already
    ''' see the adjusted values.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
        Select Case propertyName
            Case "IsDefaultParam"
                If Me.Manager IsNot Nothing AndAlso checkDefaultParamInProgress = False Then
                    ' The flag is raised before OnlyOneDefaultParam runs, because that call
                    ' changes IsDefaultParam on other rows and would otherwise start this logic
                    ' again for each of them.
                    checkDefaultParamInProgress = True
                    If Me.IsDefaultParam Then
                        Me.Manager.DocParams.OnlyOneDefaultParam(Me.Key)
                    Else
                        ' When this row is unticked, the row captured as default before the change
                        ' is passed to OnlyOneDefaultParam in place of this one.
                        If Me.oldDefaultParam IsNot Nothing Then
                            Me.Manager.DocParams.OnlyOneDefaultParam(Me.oldDefaultParam.Key)
                        End If
                    End If
                    checkDefaultParamInProgress = False
                End If
            ' A new start resets the current counter to it and pulls the end up if needed.
            ' Example: start 2000 with end 1500 gives end 2000 and actual 2000.
            Case "DocNbrStart"
                Me.DocNbrActual = Me.DocNbrStart

                If Me.DocNbrEnd < Me.DocNbrStart Then
                    Me.DocNbrEnd = Me.DocNbrStart
                End If
            Case "InvNbrStart"
                Me.InvNbrActual = Me.InvNbrStart

                If Me.InvNbrEnd < Me.InvNbrStart Then
                    Me.InvNbrEnd = Me.InvNbrStart
                End If
            Case "AccNbrStart"
                Me.AccNbrActual = Me.AccNbrStart

                If Me.AccNbrEnd < Me.AccNbrStart Then
                    Me.AccNbrEnd = Me.AccNbrStart
                End If
            ' Keeps the application-wide list of rows chosen for VAT conversion in step with the
            ' checkbox.
            Case "IsSelectedForConvertion"
                If Me.IsSelectedForConvertion Then
                    Me.Manager.Application.ItemsForVatConvertion.Add(Me)
                Else
                    Me.Manager.Application.ItemsForVatConvertion.Remove(Me)
                End If
            ' The Tax1–Tax4 properties read these fields, so their change is raised too, and
            ' bindings to the IVatConvertion view refresh.
            Case "InstFeeVAT"
                Me.OnPropertyChanged("Tax1")
            Case "DefTax"
                Me.OnPropertyChanged("Tax2")
            Case "AdditionsVat"
                Me.OnPropertyChanged("Tax3")
            Case "DeductionsVat"
                Me.OnPropertyChanged("Tax4")
        End Select


        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' The default-parameter rule is checked across the collection before the base edit is
    ''' committed. With no manager, the check is skipped.
    ''' </summary>
    Public Overrides Sub EndEdit()
        Me.Manager?.DocParams.ValidationDefaultParam(Me)
        MyBase.EndEdit()
    End Sub

    ''' <summary>
    ''' Problems are reported through SetColumnError on the affected columns. The returned value is
    ''' left at True.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Dim result As Boolean = True

        ' The reference number is the bank attention number plus invoice and address parts.
        ' Example: 6 + 14 + 6 = 26 passes, while 6 + 10 + 6 = 22 marks all three columns. If
        ' either length column is null, the sum is null; the nullable comparison then counts as
        ' false and no error is set.
        Dim lenBankAttn As Integer = Me.BankAttnNbr.Length
        Dim lenInvNbr As Integer? = Me.InvLength
        Dim invBA As Integer? = lenBankAttn + lenInvNbr
        Dim lenAddr As Integer? = Me.AdrLength
        Dim BAPlusAddr As Integer? = invBA + lenAddr

        If BAPlusAddr <> 26 AndAlso BAPlusAddr <> 0 Then
            MyBase.SetColumnError(InvoiceStrings.ErrorReferenceNumberLengthOverTheLimit, "BankAttnNbr")
            MyBase.SetColumnError(InvoiceStrings.ErrorReferenceNumberLengthOverTheLimit, "InvLength")
            MyBase.SetColumnError(InvoiceStrings.ErrorReferenceNumberLengthOverTheLimit, "AdrLength")
        End If

        ' Spaces are removed and written back into the row, so the stored IBAN is compact, not
        ' only the value being checked.
        Me.IBANNumber = Me.IBANNumber.Replace(" ", "")

        ' Only CH, DE and AT prefixes get a length check (21, 22 and 20 characters). Other
        ' countries, and values of two characters or fewer, pass unchecked.
        If Me.IBANNumber.Length > 2 Then
            Dim StrCode As String = Me.IBANNumber.Substring(0, 2).ToUpper

            Select Case StrCode
                Case "CH"
                    If Me.IBANNumber.Length <> 21 Then
                        MyBase.SetColumnError(InvoiceStrings.ErrorIncorrectCHIBAN, "IBANNumber")
                    End If
                Case "DE"
                    If Me.IBANNumber.Length <> 22 Then
                        MyBase.SetColumnError(InvoiceStrings.ErrorIncorrectDEIBan, "IBANNumber")
                    End If
                Case "AT"
                    If Me.IBANNumber.Length <> 20 Then
                        MyBase.SetColumnError(InvoiceStrings.ErrorIncorrectATIban, "IBANNumber")
                    End If
            End Select
        End If

        ' Nullable comparison: if either bound is null, no error is set.
        If Me.DocNbrEnd < Me.DocNbrStart Then
            MyBase.SetColumnError("Letzte Dok-Nbr muss grösser als Erste Dok-Nbr", "DocNbrEnd")
        End If

        If Me.InvNbrEnd < Me.InvNbrStart Then
            MyBase.SetColumnError("RNG-End muss grösser als RNG-Start", "InvNbrEnd")
        End If

        ' An empty source key is flagged on its column.
        If Me.DocSourceKey = Guid.Empty Then
            MyBase.SetColumnError("null", "DocSourceKey")
        End If

        Return result
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function


    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The copy is shallow, comes back as non-default, and is added to the manager's collection.
    ''' </summary>
    Public Function CopyDocParam() As DocParam
        Dim newDocParam = MyBase.ShallowCopy(Of DocParam)()
        ' Only one parameter set is the default, so the copy of the default is not.
        newDocParam.IsDefaultParam = False

        ' The name is cut to 28 characters before the 7-character "(Kopie)" prefix is added, so a
        ' copied name is at most 35 characters. Example: a 30-character name becomes 28 characters
        ' plus the prefix.
        If newDocParam.ParamName.Length > 28 Then
            newDocParam.ParamName = newDocParam.ParamName.Remove(28, newDocParam.ParamName.Length - 28)
        End If
        newDocParam.ParamName = "(Kopie)" + newDocParam.ParamName

        Me.Manager.DocParams.Add(newDocParam)

        Return newDocParam
    End Function

#End Region 'Methods

#Region "Old Compatibility"

    ''' <summary>
    ''' Exposes the parameter name through the VAT-conversion interface.
    ''' </summary>
    Public ReadOnly Property Name As String Implements IVatConvertion.Name
        Get
            Return ParamName
        End Get
    End Property

    Public Property Tax1 As Object Implements IVatConvertion.Tax1
        Get
            Return InstFeeVAT
        End Get
        Set(value As Object)
            ' Anything that is not a Tax, including Nothing, clears the key to Guid.Empty. The
            ' getter returns the related tax object, not the key.
            InstFeeVATKey = If(TryCast(value, Tax)?.Key, Guid.Empty)
        End Set
    End Property

    Public Property Tax2 As Object Implements IVatConvertion.Tax2
        Get
            Return DefTax
        End Get
        Set(value As Object)
            DefTaxKey = If(TryCast(value, Tax)?.Key, Guid.Empty)
        End Set
    End Property

#End Region 'Old Compatibility

End Class 'DocParam
