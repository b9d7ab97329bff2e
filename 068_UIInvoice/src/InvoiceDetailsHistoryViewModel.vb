' Backs a WPF grid editor for the line items of a historical document header. Assigning SelDoc
' exposes that header's line collection as DocDetailsSource and supplies defaults for rows created
' through it. Every line carries a PosiSort order number: inserting shifts later lines down,
' deleting renumbers from 1, and each structural change re-sorts the collection by PosiSort.
' Commands are built lazily, mostly take the DataGrid as parameter, and are gated by CanAttachLine
' (a document with a line collection exists) or CanInsertLine (which also needs a selected line in
' a non-empty collection). A single copied line is held for one paste and is dropped by most other
' edits.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Api
Imports Api.AppSettings
Imports Api.Base
Imports Api.Financial
Imports Api.Invoice
Imports Ixtelix.Data
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports UI.BaseData

Public Class InvoiceDetailsHistoryViewModel
    Implements INotifyPropertyChanged

#Region "Private member"

    ''' <summary>
    ''' Source of the financial, base-data and settings managers; the constructor guarantees it is
    ''' never Nothing.
    ''' </summary>
    Private _app As Api.Application
    Private WithEvents _selDoc As DocHdrHist
    ''' <summary>
    ''' Mirrors SelDoc.DocDetailHists and is Nothing whenever SelDoc is Nothing; all add, remove and
    ''' sort operations go through it.
    ''' </summary>
    Private _docDetailsSource As DocDetailHists
    Private _SelDocDet As DocDetailHist
    ''' <summary>
    ''' The line held by CopyLine for the next PasteLine. It is cleared after one paste and by
    ''' ResetCopiedLine, and PasteLineCommand stays disabled while it is Nothing.
    ''' </summary>
    Private _SelDocDetCopy As DocDetailHist

    ''' <summary>
    ''' Each command field is created on the first read of its property and then reused, so bindings
    ''' always receive the same instance.
    ''' </summary>
    Private _CopyLine As ICommand
    Private _PasteLine As ICommand

    Private _InsertArticle As ICommand
    Private _AttachArticle As ICommand
    Private _DeletePosition As ICommand
    Private _MoveUp As ICommand
    Private _MoveDown As ICommand
    Private _InsertText As ICommand
    Private _AttachText As ICommand
    Private _InsertArticleManually As ICommand
    Private _AttachArticleManually As ICommand
    Private _ChangeToTitle As ICommand
    Private _ChangeToTotal As ICommand
    Private _InsertPageBreak As ICommand
    Private _InsertContainer As ICommand
    Private _AttachContainer As ICommand
    Private _BackToNormalFormat As ICommand

#End Region

#Region "Public Constructor"

    ''' <summary>
    ''' Rejecting Nothing here lets every member dereference _app without checks.
    ''' </summary>
    Public Sub New(app As Api.Application)
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))

        _app = app

    End Sub

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Builds the title font on every read. It starts from the default font settings and uses the
    ''' configured title font only when a settings manager exists and the setting is not blank.
    ''' </summary>
    Public ReadOnly Property TitleFormat As FontInfo
        Get
            Dim font = StringExtensions.DefaultFontSettings

            If _app.AppSettingsManager IsNot Nothing AndAlso
                    Not String.IsNullOrWhiteSpace(AppSettingsHelper.GetDefaultTitleRtfFont(_app.AppSettingsManager)) Then

                ' A setting that fails to parse is ignored, so the getter falls back to the
                ' default font rather than throwing.
                Try
                    font = FontInfoConverter.GetFontInfoFromXmlString(AppSettingsHelper.GetDefaultTitleRtfFont(_app.AppSettingsManager))
                Catch ex As Exception

                End Try
            End If

            ' Inside a VB property Get, assigning to the property's own name sets the value that
            ' the getter returns.
            TitleFormat = font
        End Get
    End Property

    Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return _app.FinancialManager
        End Get
    End Property

    Public ReadOnly Property BaseDataManager As BaseDataManager
        Get
            Return _app.BaseDataManager
        End Get
    End Property

    Public ReadOnly Property DocDetailsSource As DocDetailHists
        Get
            Return _docDetailsSource
        End Get
    End Property

    ''' <summary>
    ''' Switching documents moves the AddingNew subscription to the new line collection and
    ''' publishes the new DocDetailsSource. Assigning the same header again does nothing.
    ''' </summary>
    Public Property SelDoc As DocHdrHist
        Get
            Return _selDoc
        End Get
        Set(value As DocHdrHist)
            If Not Equals(_selDoc, value) Then
                If _selDoc IsNot Nothing Then
                    ' Unhooking the old collection keeps it from still calling
                    ' DocDetails_AddingNew after another document is selected.
                    RemoveHandler _selDoc.DocDetailHists.AddingNew, AddressOf DocDetails_AddingNew
                End If

                _selDoc = value

                OnPropertyChanged(NameOf(SelDoc))

                If _selDoc Is Nothing Then

                    _docDetailsSource = Nothing
                Else
                    AddHandler _selDoc.DocDetailHists.AddingNew, AddressOf DocDetails_AddingNew

                    _docDetailsSource = _selDoc.DocDetailHists
                End If

                ' Raised in both branches, so the grid rebinds when the source is cleared as well
                ' as when it is replaced.
                OnPropertyChanged(NameOf(DocDetailsSource))
            End If
        End Set
    End Property

    Public Property SelDocDet As DocDetailHist
        Get
            Return _SelDocDet
        End Get
        Set(value As DocDetailHist)
            ' Re-assigning the line that is already selected raises no PropertyChanged.
            If Not Equals(_SelDocDet, value) Then
                _SelDocDet = value

                OnPropertyChanged(NameOf(SelDocDet))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Append overload: a posiSort of 0 skips the shifting of existing lines.
    ''' </summary>
    Friend Function AddNewPosition(lineType As LineType, dg As DataGrid) As DocDetailHist
        Return AddNewPosition(lineType, 0, dg)
    End Function

    ''' <summary>
    ''' Adds a line of the given type and selects it, or returns Nothing when no document is loaded.
    ''' A positive posiSort inserts at that position; 0 appends without renumbering.
    ''' </summary>
    Friend Function AddNewPosition(lineType As LineType, posiSort As Integer, dg As DataGrid) As DocDetailHist
        If DocDetailsSource IsNot Nothing Then
            ' Any structural change discards the copied line, which disables paste until the next
            ' copy.
            ResetCopiedLine()

            If Not dg Is Nothing Then
                ' The pending grid row edit is committed first so the row being edited keeps its
                ' typed values before the collection changes.
                dg.CommitEdit(DataGridEditingUnit.Row, True)
            End If

            If Not SelDocDet Is Nothing Then
                SelDocDet.EndEdit()
            End If

            ' Shifting must happen before AddNew, so the new line is not among the lines pushed
            ' down.
            If posiSort > 0 Then InsertRow(posiSort)

            ' AddNew raises AddingNew, so the result arrives preset as an Article with PartUnits 1
            ' before its type is overwritten here.
            Dim result = DocDetailsSource.AddNew
            result.LineType = lineType
            ' Text, total and title lines get no PartUnits; every other type gets 1. For example,
            ' a Text line gets Nothing and a PageBreak line gets 1.
            If CanChangeLineType(lineType) Then
                result.PartUnits = Nothing
            Else
                result.PartUnits = 1
            End If

            ' When appending, PosiSort keeps whatever value the new object was created with.
            If posiSort > 0 Then
                result.PosiSort = posiSort
            End If

            ' Re-sorting places the new line at its PosiSort in the grid.
            DocDetailsSource.Sort = NameOf(DocDetailHist.PosiSort)

            ' Selecting the new line lets later commands, such as a title change, act on it
            ' straight away.
            SelDocDet = result

            Return result
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Makes room at posiSort by moving every line at or after it down by one. With positions 1, 2,
    ''' 3 and posiSort 2, the old 2 and 3 become 3 and 4, which leaves 2 free for the caller.
    ''' </summary>
    Private Sub InsertRow(posiSort As Integer)
        ' The filter is evaluated lazily as the loop runs, and each line is tested once, so a line
        ' just raised to posiSort + 1 is not raised again. SelDoc.DocDetailHists is the same
        ' collection as DocDetailsSource.
        Dim collectionToChange = SelDoc.DocDetailHists.Where(Function(itm) itm.PosiSort >= posiSort)

        For Each mItm In collectionToChange
            mItm.PosiSort += 1
        Next

        DocDetailsSource.Sort = NameOf(DocDetailHist.PosiSort)
    End Sub

    Private Sub RemovePosition()
        DocDetailsSource.Remove(SelDocDet)

        Dim i As Integer = 1
        For Each mitm In DocDetailsSource
            mitm.PosiSort = i
            i += 1
        Next

        DocDetailsSource.Sort = NameOf(DocDetailHist.PosiSort)
    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Supplies the default object for every new line in the current document's collection, whether
    ''' the grid or AddNew creates it: an Article line with one part unit.
    ''' </summary>
    Private Sub DocDetails_AddingNew(sender As Object, e As AddingNewEventArgs)
        Dim newItm = New DocDetailHist
        newItm.LineType = LineType.Article
        newItm.PartUnits = 1

        e.NewObject = newItm
    End Sub

    ''' <summary>
    ''' Shows the text module picker as a modal dialog, pre-filtered with the trimmed selection, and
    ''' returns the picked text. It returns an empty string when the dialog is cancelled or the
    ''' result is blank. selectedText must not be Nothing, because Trim is called on it.
    ''' </summary>
    Friend Function GetTextModule(selectedText As String) As String
        Dim TextModuleListView = New TextModuleWindow With {
            .DataContext = BaseDataManager.TextBlocks,
            .SearchText = selectedText.Trim
        }

        ' ShowDialog returns a nullable Boolean, and GetValueOrDefault treats Nothing (closed
        ' without a result) as False.
        If TextModuleListView.ShowDialog.GetValueOrDefault AndAlso
                Not String.IsNullOrWhiteSpace(TextModuleListView.Result) Then

            Return TextModuleListView.Result
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Text, total and title lines are the only types that may switch among these formats. The same
    ''' test decides which new lines get no PartUnits.
    ''' </summary>
    Private Function CanChangeLineType(lineType As LineType) As Boolean
        Select Case lineType
            Case LineType.Text, LineType.Total, LineType.Title
                Return True

            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' True when a document with a line collection is loaded, so a line can be appended even to an
    ''' empty list.
    ''' </summary>
    Private Function CanAttachLine() As Boolean
        If SelDoc Is Nothing Then
            Return False
        ElseIf DocDetailsSource Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Adds the need for at least one line and a selection, because insert, move, delete and format
    ''' actions work relative to the selected line.
    ''' </summary>
    Private Function CanInsertLine() As Boolean
        If SelDoc Is Nothing Then
            Return False
        ElseIf DocDetailsSource Is Nothing Then
            Return False
        ElseIf DocDetailsSource.Count = 0 OrElse SelDocDet Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Only drops the reference held for pasting; the grid's lines are not touched.
    ''' </summary>
    Private Sub ResetCopiedLine()
        If Not _SelDocDetCopy Is Nothing Then _SelDocDetCopy = Nothing
    End Sub

    Private Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

#Region "Interface implementations"

#Region "ICommand"

#Region "Copy/Paste"

    ''' <summary>
    ''' Enabled only when the command parameter is a DataGrid and a line is selected.
    ''' </summary>
    Public ReadOnly Property CopyLineCommand As ICommand
        Get
            If _CopyLine Is Nothing Then
                _CopyLine = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                                Sub(dg) CopyLine(TryCast(dg, DataGrid)),
                                                                Function(dg) If(TypeOf dg IsNot DataGrid, False, CanInsertLine()),
                                                                NameOf(CopyLineCommand))
            End If

            Return _CopyLine
        End Get
    End Property

    Public ReadOnly Property PasteLineCommand As ICommand
        Get
            If _PasteLine Is Nothing Then
                ' Also requires a copied line to exist. A paste may still append when nothing is
                ' selected, because CanAttachLine does not need a selection.
                _PasteLine = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                                Sub(dg) PasteLine(TryCast(dg, DataGrid)),
                                                                Function(dg) If(TypeOf dg IsNot DataGrid, False, _SelDocDetCopy Is Nothing = False AndAlso CanAttachLine()),
                                                                NameOf(PasteLineCommand))
            End If

            Return _PasteLine
        End Get
    End Property

#End Region

#Region "Insert"

    ''' <summary>
    ''' Insert commands need a selected line as the anchor, while the attach commands below only
    ''' need a loaded document.
    ''' </summary>
    Public ReadOnly Property InsertArticleCommand As ICommand
        Get
            If _InsertArticle Is Nothing Then
                _InsertArticle = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                                    Sub(dg) InsertArticle(TryCast(dg, DataGrid)),
                                                                    Function(dg) If(TypeOf dg IsNot DataGrid, False, CanInsertLine()),
                                                                    NameOf(InsertArticleCommand))
            End If

            Return _InsertArticle
        End Get
    End Property

    ''' <summary>
    ''' Appends at the end, so an empty document is enough to enable it.
    ''' </summary>
    Public ReadOnly Property AttachArticleCommand As ICommand
        Get
            If _AttachArticle Is Nothing Then
                _AttachArticle = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                        Sub(dg) AttachArticle(TryCast(dg, DataGrid)),
                                        Function(dg) If(TypeOf dg IsNot DataGrid, False, CanAttachLine()),
                                        NameOf(AttachArticleCommand))
            End If

            Return _AttachArticle
        End Get
    End Property

    Public ReadOnly Property InsertTextCommand As ICommand
        Get
            If _InsertText Is Nothing Then
                _InsertText = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                                Sub(dg) InsertText(TryCast(dg, DataGrid)),
                                                                Function(dg) If(TypeOf dg IsNot DataGrid, False, CanInsertLine()),
                                                                NameOf(InsertTextCommand))
            End If

            Return _InsertText
        End Get
    End Property

    Public ReadOnly Property InsertArticleManuallyCommand As ICommand
        Get
            If _InsertArticleManually Is Nothing Then
                _InsertArticleManually = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                            Sub(dg) InsertArticleManually(TryCast(dg, DataGrid)),
                                            Function(dg) If(TypeOf dg IsNot DataGrid, False, CanInsertLine()),
                                            NameOf(InsertArticleManuallyCommand))
            End If

            Return _InsertArticleManually
        End Get
    End Property

    Public ReadOnly Property AttachTextCommand As ICommand
        Get
            If _AttachText Is Nothing Then
                _AttachText = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                        Sub(dg) AttachText(TryCast(dg, DataGrid)),
                                        Function(dg) If(TypeOf dg IsNot DataGrid, False, CanAttachLine()),
                                        NameOf(AttachTextCommand))
            End If

            Return _AttachText
        End Get
    End Property

    Public ReadOnly Property AttachArticleManuallyCommand As ICommand
        Get
            If _AttachArticleManually Is Nothing Then
                _AttachArticleManually = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                        Sub(dg) AttachArticleManually(TryCast(dg, DataGrid)),
                                        Function(dg) If(TypeOf dg IsNot DataGrid, False, CanAttachLine()),
                                        NameOf(AttachArticleManuallyCommand))
            End If

            Return _AttachArticleManually
        End Get
    End Property

#End Region

#Region "General"

    Public ReadOnly Property DeletePositionCommand As ICommand
        Get
            If _DeletePosition Is Nothing Then
                ' Parameterless command: deleting works on SelDocDet and needs no grid reference.
                _DeletePosition = New UMRelayCommand(Me.GetType().Name,
                                                        AddressOf DeletePosition,
                                                        Function() CanInsertLine(),
                                                        NameOf(DeletePositionCommand))
            End If

            Return _DeletePosition
        End Get
    End Property

    Public ReadOnly Property MoveUpCommand As ICommand
        Get
            If _MoveUp Is Nothing Then
                _MoveUp = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                            Sub(dg) MoveUp(TryCast(dg, DataGrid)),
                                                            Function(dg) If(TypeOf dg IsNot DataGrid, False, CanInsertLine()),
                                                            NameOf(MoveUpCommand))
            End If

            Return _MoveUp
        End Get
    End Property

    Public ReadOnly Property MoveDownCommand As ICommand
        Get
            If _MoveDown Is Nothing Then
                _MoveDown = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                            Sub(dg) MoveDown(TryCast(dg, DataGrid)),
                                                            Function(dg) If(TypeOf dg IsNot DataGrid, False, CanInsertLine()),
                                                            NameOf(MoveDownCommand))
            End If

            Return _MoveDown
        End Get
    End Property

#End Region

#Region "Change"

    Public ReadOnly Property ChangeToTitleCommand As ICommand
        Get
            If _ChangeToTitle Is Nothing Then
                ' AndAlso makes sure CanInsertLine has confirmed a selected line before its
                ' LineType is read.
                _ChangeToTitle = New UMRelayCommand(Me.GetType().Name,
                                                        AddressOf ChangeToTitle,
                                                        Function() CanInsertLine() AndAlso CanChangeLineType(SelDocDet.LineType),
                                                        NameOf(ChangeToTitleCommand))
            End If

            Return _ChangeToTitle
        End Get
    End Property

    Public ReadOnly Property ChangeToTotalCommand As ICommand
        Get
            If _ChangeToTotal Is Nothing Then
                _ChangeToTotal = New UMRelayCommand(Me.GetType().Name,
                                                        AddressOf ChangeToTotal,
                                                        Function() CanInsertLine() AndAlso CanChangeLineType(SelDocDet.LineType),
                                                        NameOf(ChangeToTotalCommand))
            End If

            Return _ChangeToTotal
        End Get
    End Property

#End Region

#Region "Block break"

    Public ReadOnly Property InsertPageBreakCommand As ICommand
        Get
            If _InsertPageBreak Is Nothing Then
                _InsertPageBreak = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                                Sub(dg) InsertPageBreak(TryCast(dg, DataGrid)),
                                                                Function(dg) If(TypeOf dg IsNot DataGrid, False, CanInsertLine()),
                                                                NameOf(InsertPageBreakCommand))
            End If

            Return _InsertPageBreak
        End Get
    End Property

#End Region

#Region "Container"

    Public ReadOnly Property InsertContainerCommand As ICommand
        Get
            If _InsertContainer Is Nothing Then
                _InsertContainer = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                                                Sub(dg) InsertContainer(TryCast(dg, DataGrid)),
                                                                Function(dg) If(TypeOf dg IsNot DataGrid, False, CanInsertLine()),
                                                                NameOf(InsertContainerCommand))
            End If

            Return _InsertContainer
        End Get
    End Property

    Public ReadOnly Property AttachContainerCommand As ICommand
        Get
            If _AttachContainer Is Nothing Then
                _AttachContainer = New UMRelayCommand(Of Object)(Me.GetType().Name,
                                        Sub(dg) AttachContainer(TryCast(dg, DataGrid)),
                                        Function(dg) If(TypeOf dg IsNot DataGrid, False, CanAttachLine()),
                                        NameOf(AttachContainerCommand))
            End If

            Return _AttachContainer
        End Get
    End Property

#End Region

#Region "Back to normal format"

    Public ReadOnly Property BackToNormalFormatCommand As ICommand
        Get
            If _BackToNormalFormat Is Nothing Then
                _BackToNormalFormat = New UMRelayCommand(Me.GetType().Name,
                                                        AddressOf BackToNormalFormat,
                                                        Function() CanInsertLine(),
                                                        NameOf(BackToNormalFormatCommand))
            End If

            Return _BackToNormalFormat
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Snapshots the selected line after its pending edits are committed, then returns focus to the
    ''' grid so keyboard editing continues.
    ''' </summary>
    Public Sub CopyLine(dg As DataGrid)
        UIServices.SetBusyState()

        If CanInsertLine() Then
            If Not dg Is Nothing Then
                dg.CommitEdit(DataGridEditingUnit.Row, True)
            End If

            If Not SelDocDet Is Nothing Then
                SelDocDet.EndEdit()
            End If

            ' The buffer holds a separate object produced by ShallowCopy, not the selected line
            ' itself, so pasting adds a new entry to the collection.
            _SelDocDetCopy = SelDocDet.ShallowCopy(Of DocDetailHist)()

            If Not dg Is Nothing Then
                dg.Focus()
                dg.TrySetFocusCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts the copied line directly below the selection, or at PosiSort 0 when nothing is
    ''' selected. It then selects the pasted line and empties the buffer.
    ''' </summary>
    Public Sub PasteLine(dg As DataGrid)
        UIServices.SetBusyState()

        If Not _SelDocDetCopy Is Nothing AndAlso CanAttachLine() Then
            If Not dg Is Nothing Then
                dg.CommitEdit(DataGridEditingUnit.Row, True)
            End If

            If Not SelDocDet Is Nothing Then
                SelDocDet.EndEdit()
            End If

            If Not SelDocDet Is Nothing Then
                _SelDocDetCopy.PosiSort = SelDocDet.PosiSort + 1
                InsertRow(SelDocDet.PosiSort + 1)
            Else
                _SelDocDetCopy.PosiSort = 0
            End If

            ' Adding it after the shift keeps the copy's PosiSort out of the renumbering.
            DocDetailsSource.Add(_SelDocDetCopy)

            DocDetailsSource.Sort = NameOf(DocDetailHist.PosiSort)

            SelDocDet = _SelDocDetCopy

            ' Clearing the buffer limits each copy to one paste, because the same object cannot be
            ' added to the collection twice.
            ResetCopiedLine()

            If Not dg Is Nothing Then
                dg.Focus()
                dg.TrySetFocusCell()
            End If

        End If
    End Sub

    ''' <summary>
    ''' With a selection, the new article takes the selected line's PosiSort, so it appears above
    ''' that line and the selected line moves down. Without a selection, the article is appended.
    ''' </summary>
    Public Sub InsertArticle(dg As DataGrid)
        UIServices.SetBusyState()

        If CanAttachLine() Then
            ' CanAttachLine already holds here, so a false CanInsertLine means the list is empty
            ' or nothing is selected.
            If Not CanInsertLine() Then
                AddNewPosition(LineType.Article, dg)
            Else
                AddNewPosition(LineType.Article, SelDocDet.PosiSort, dg)
            End If

            If Not dg Is Nothing Then
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always appends, whatever line is selected.
    ''' </summary>
    Public Sub AttachArticle(dg As DataGrid)
        UIServices.SetBusyState()

        If CanAttachLine() Then
            AddNewPosition(LineType.Article, dg)

            If Not dg Is Nothing Then
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation first; the dialog's default button is Yes. RemovePosition then
    ''' renumbers the remaining lines.
    ''' </summary>
    Public Sub DeletePosition()
        UIServices.SetBusyState()

        If CanInsertLine() Then
            ' The prompt is filled in with the selected line's ToString text.
            If MessageBox.Show(String.Format(InvoiceStrings.MsgQuestionReallyWantToDeleteSelectedLine, SelDocDet.ToString),
                                    InvoiceStrings.MsgTitleDeleteLine,
                               MessageBoxButton.YesNo,
                               MessageBoxImage.Question,
                               MessageBoxResult.Yes) = MessageBoxResult.Yes Then

                UIHelper.SetWaitCursor()

                ' The wait cursor is shown only for the removal and renumbering.
                RemovePosition()

                UIHelper.RemoveWaitCursor()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits pending grid and line edits and refocuses the grid. PosiSort values are not changed
    ''' here.
    ''' </summary>
    Public Sub MoveUp(dg As DataGrid)
        UIServices.SetBusyState()
        ResetCopiedLine()

        If CanInsertLine() Then
            If Not dg Is Nothing Then
                dg.CommitEdit(DataGridEditingUnit.Row, True)
            End If

            If Not SelDocDet Is Nothing Then
                SelDocDet.EndEdit()
            End If

            ' Because the setter's Equals check sees the same line, this assignment raises no
            ' PropertyChanged.
            SelDocDet = SelDocDet

            If Not dg Is Nothing Then
                dg.Focus()
                dg.TrySetFocusCell()
            End If
        End If
    End Sub

    Public Sub MoveDown(dg As DataGrid)
        UIServices.SetBusyState()
        ResetCopiedLine()

        If CanInsertLine() Then
            If Not dg Is Nothing Then
                dg.CommitEdit(DataGridEditingUnit.Row, True)
            End If

            If Not SelDocDet Is Nothing Then
                SelDocDet.EndEdit()
            End If

            SelDocDet = SelDocDet

            If Not dg Is Nothing Then
                dg.Focus()
                dg.TrySetFocusCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same insert-or-append rule as InsertArticle for a text line, which gets no PartUnits. The
    ''' grid is focused before the cell is selected.
    ''' </summary>
    Public Sub InsertText(dg As DataGrid)
        UIServices.SetBusyState()

        If CanAttachLine() Then
            If Not CanInsertLine() Then
                AddNewPosition(LineType.Text, dg)
            Else
                AddNewPosition(LineType.Text, SelDocDet.PosiSort, dg)
            End If

            If Not dg Is Nothing Then
                dg.Focus()
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends a text line at the end of the list.
    ''' </summary>
    Public Sub AttachText(dg As DataGrid)
        UIServices.SetBusyState()

        If CanAttachLine() Then
            AddNewPosition(LineType.Text, dg)

            If Not dg Is Nothing Then
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same insert-or-append rule, creating an ArticleManual line with PartUnits 1.
    ''' </summary>
    Public Sub InsertArticleManually(dg As DataGrid)
        UIServices.SetBusyState()

        If CanAttachLine() Then
            If Not CanInsertLine() Then
                AddNewPosition(LineType.ArticleManual, dg)
            Else
                AddNewPosition(LineType.ArticleManual, SelDocDet.PosiSort, dg)
            End If

            If Not dg Is Nothing Then
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends an ArticleManual line at the end of the list.
    ''' </summary>
    Public Sub AttachArticleManually(dg As DataGrid)
        UIServices.SetBusyState()

        If CanAttachLine() Then
            AddNewPosition(LineType.ArticleManual, dg)

            If Not dg Is Nothing Then
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only text, total or title lines can become titles. A blank PartName first gets a default
    ''' caption, and the text is then formatted as RTF with TitleFormat.
    ''' </summary>
    Public Sub ChangeToTitle()
        UIServices.SetBusyState()
        ResetCopiedLine()

        If CanInsertLine() Then
            If CanChangeLineType(SelDocDet.LineType) Then
                If String.IsNullOrWhiteSpace(SelDocDet.PartName) Then SelDocDet.PartName = "Ein Titel"

                SelDocDet.LineType = LineType.Title
                SelDocDet.PartName = SelDocDet.PartName.RtfSetFormat(TitleFormat)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only text, total or title lines can become totals. A blank PartName gets a default caption,
    ''' and the text is formatted in the default font made bold.
    ''' </summary>
    Public Sub ChangeToTotal()
        UIServices.SetBusyState()
        ResetCopiedLine()

        If CanInsertLine() Then
            If CanChangeLineType(SelDocDet.LineType) Then
                If String.IsNullOrWhiteSpace(SelDocDet.PartName) Then SelDocDet.PartName = "Zwischensumme"

                SelDocDet.LineType = LineType.Total

                Dim font = StringExtensions.DefaultFontSettings
                font.Weight = FontWeights.Bold

                SelDocDet.PartName = SelDocDet.PartName.RtfSetFormat(font)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts a page break above the selected line, or appends one when nothing is selected.
    ''' </summary>
    Public Sub InsertPageBreak(dg As DataGrid)
        UIServices.SetBusyState()

        If CanAttachLine() Then
            If Not CanInsertLine() Then
                AddNewPosition(LineType.PageBreak, dg)
            Else
                AddNewPosition(LineType.PageBreak, SelDocDet.PosiSort, dg)
            End If

            If Not dg Is Nothing Then
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts an ObjectItem line above the selected line, or appends one; it gets PartUnits 1 like
    ''' other non-text types.
    ''' </summary>
    Public Sub InsertContainer(dg As DataGrid)
        UIServices.SetBusyState()

        If CanAttachLine() Then
            If Not CanInsertLine() Then
                AddNewPosition(LineType.ObjectItem, dg)
            Else
                AddNewPosition(LineType.ObjectItem, SelDocDet.PosiSort, dg)
            End If

            If Not dg Is Nothing Then
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends an ObjectItem line at the end of the list.
    ''' </summary>
    Public Sub AttachContainer(dg As DataGrid)
        UIServices.SetBusyState()

        If CanAttachLine() Then
            AddNewPosition(LineType.ObjectItem, dg)

            If Not dg Is Nothing Then
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Text, total and title lines revert to Text. For every selected line, including articles,
    ''' PartName is formatted again with a Nothing FontInfo.
    ''' </summary>
    Public Sub BackToNormalFormat()
        UIServices.SetBusyState()
        ResetCopiedLine()

        If CanInsertLine() Then
            If CanChangeLineType(SelDocDet.LineType) Then
                SelDocDet.LineType = LineType.Text
            End If

            SelDocDet.PartName = SelDocDet.PartName.RtfSetFormat(CType(Nothing, FontInfo))
        End If
    End Sub

    ''' <summary>
    ''' Replaces the selected line's PartName with a text module picked in the dialog. An empty pick
    ''' leaves the line unchanged.
    ''' </summary>
    Public Sub InsertTextModule(SelectedText As String)
        UIServices.SetBusyState()
        ResetCopiedLine()

        ' The dialog reads BaseDataManager.TextBlocks, so it is opened only when that manager
        ' exists.
        If CanInsertLine() AndAlso BaseDataManager IsNot Nothing Then
            Dim selectedTextModule = GetTextModule(SelectedText)

            If Not String.IsNullOrWhiteSpace(selectedTextModule) Then
                SelDocDet.PartName = selectedTextModule
            End If
        End If
    End Sub

    ''' <summary>
    ''' Calls Cancel on the selected line only when it reports changes, and shows a wait cursor
    ''' around the call.
    ''' </summary>
    Public Sub CancelChanges()
        UIServices.SetBusyState()
        ResetCopiedLine()

        If CanInsertLine() AndAlso SelDocDet.HasChanges Then
            UIHelper.SetWaitCursor()

            SelDocDet.Cancel()

            UIHelper.RemoveWaitCursor()
        End If
    End Sub

#End Region

#End Region

#Region "Events"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#End Region

End Class
