' Backs an invoice line editor. It holds the selected document header, exposes that header's
' detail lines as DocDetailsSource, and offers grid commands that add, insert, copy, paste, move,
' delete, export and reformat lines. Setting SelDoc moves the AddingNew subscription from the old
' header's detail collection to the new one and raises notifications for SelDoc and then
' DocDetailsSource. Most line-creating commands go through AddNewPosition. It commits pending
' edits, shifts later lines through InsertRow when inserting, sets PosiSort, re-sorts, renumbers,
' and then selects and focuses the new row. One copied line waits in _SelDocDetCopy between
' CopyLine and PasteLine, and ResetCopiedLine clears it before moves, additions and format
' changes, and after a paste.
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Api
Imports Api.Base
Imports Api.Common
Imports Api.Financial
Imports Api.Invoice
Imports Ixtelix.Data
Imports Ixtelix.UserManagement.Api
Imports UI.Common
Imports UI.BaseData
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Public Class InvoiceDetailsViewModel : Implements INotifyPropertyChanged

  ''' <summary>
  ''' Application object that supplies settings and the financial and base data managers; it is
  ''' never Nothing after construction because the constructor rejects Nothing.
  ''' </summary>
  Private _app As Application

  ''' <summary>
  ''' Selected document header; its DocDetails collection's AddingNew event is hooked and unhooked
  ''' by hand in the SelDoc setter.
  ''' </summary>
  Private WithEvents _selDoc As DocHdr
  ''' <summary>
  ''' Mirrors SelDoc.DocDetails, or is Nothing when no document is selected; every line operation in
  ''' this class works through it.
  ''' </summary>
  Private _docDetailsSource As DocDetails

  Private _SelDocDet As DocDetail
  ''' <summary>
  ''' Shallow copy made by CopyLine; it stays here until PasteLine adds it or ResetCopiedLine clears
  ''' it, and PasteLineCommand is enabled only while it is set.
  ''' </summary>
  Private _SelDocDetCopy As DocDetail

  ''' <summary>
  ''' Requires an application instance and throws ArgumentNullException for Nothing, so later member
  ''' access through _app needs no null check.
  ''' </summary>
  Public Sub New(app As Application)
    If app Is Nothing Then
      Throw New ArgumentNullException(NameOf(app))
    End If
    _app = app
  End Sub

  Public ReadOnly Property TitleFormat As FontInfo
    Get
      ' Computed fresh on each read: it starts from the default font settings and is replaced by
      ' the stored title font only when a settings manager exists and the stored value is not
      ' blank.
      Dim fi As FontInfo = StringExtensions.DefaultFontSettings
      ' The setting is read twice, once for the blank check and once for parsing, so a value that
      ' changes in between is parsed as it is at the second read.
      If _app.AppSettingsManager IsNot Nothing AndAlso
         (Not String.IsNullOrWhiteSpace(AppSettings.AppSettingsHelper.GetDefaultTitleRtfFont(_app.AppSettingsManager))) Then
        Try
          ' If parsing the stored XML throws, the default font set above is returned unchanged.
          fi = FontInfoConverter.GetFontInfoFromXmlString(AppSettings.AppSettingsHelper.GetDefaultTitleRtfFont(_app.AppSettingsManager))
        Catch ex As Exception
          ' Nichts machen, wenn die Default-Settings nicht ausgelesen werden können
        End Try
      End If
      Return fi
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

  ''' <summary>
  ''' Read-only; it changes only through the SelDoc setter, which raises its change notification.
  ''' </summary>
  Public ReadOnly Property DocDetailsSource As DocDetails
    Get
      Return _docDetailsSource
    End Get
  End Property

  Public Property SelDoc As DocHdr
    Get
      Return _selDoc
    End Get
    Set(value As DocHdr)
      ' Assigning the same header again does nothing, so the AddingNew handler is not attached
      ' twice and no notifications fire.
      If Not Object.Equals(_selDoc, value) Then
        If _selDoc IsNot Nothing Then
          ' The handler is detached from the previous header's collection before replacing it, so
          ' that collection no longer calls into this view model.
          RemoveHandler _selDoc.DocDetails.AddingNew, AddressOf DocDetails_AddingNew
        End If
        _selDoc = value
        ' SelDoc is announced before _docDetailsSource is updated, so listeners that react to
        ' SelDoc still read the old DocDetailsSource until the second notification.
        OnPropertyChanged(NameOf(SelDoc))
        If _selDoc Is Nothing Then
          _docDetailsSource = Nothing
        Else
          ' New rows created through AddNew on this collection now receive the defaults from
          ' DocDetails_AddingNew.
          AddHandler _selDoc.DocDetails.AddingNew, AddressOf DocDetails_AddingNew
          _docDetailsSource = _selDoc.DocDetails
        End If
        OnPropertyChanged(NameOf(DocDetailsSource))
      End If
    End Set
  End Property

  Public Property SelDocDet As DocDetail
    Get
      Return _SelDocDet
    End Get
    Set(value As DocDetail)
      ' The equality guard makes reassigning the same line a no-op without a notification, which
      ' MoveUp and MoveDown depend on.
      If Not Object.Equals(_SelDocDet, value) Then
        _SelDocDet = value
        OnPropertyChanged(NameOf(SelDocDet))
      End If
    End Set
  End Property

#Region "Business Logic"

  ''' <summary>
  ''' Appending overload: passing posiSort 0 skips the shifting in InsertRow and keeps whatever
  ''' PosiSort the new line receives from AddNew.
  ''' </summary>
  Friend Function AddNewPosition(lineType As Api.Invoice.LineType, dg As DataGrid, Optional IsTextModule As Boolean = False) As DocDetail
    Return AddNewPosition(lineType, 0, dg, IsTextModule)
  End Function

  ''' <summary>
  ''' Returns Nothing when no document is loaded, otherwise the new line; a posiSort above zero
  ''' inserts at that position, and zero or less appends.
  ''' </summary>
  Friend Function AddNewPosition(lineType As Api.Invoice.LineType, posiSort As Integer, dg As DataGrid, Optional IsTextModule As Boolean = False) As DocDetail
    If DocDetailsSource Is Nothing Then Return Nothing

    ' Adding a line discards any copied line, which disables PasteLineCommand.
    ResetCopiedLine()
    If dg IsNot Nothing Then
      ' beendet den im Grid laufenden Edit Mode, falls vorhanden.
      dg.CommitEdit(DataGridEditingUnit.Row, True)
    End If
    ' Ends the selected line's in-progress edit before the collection is restructured and the
    ' selection moves away from it.
    If SelDocDet IsNot Nothing Then
      SelDocDet.EndEdit()
    End If

    ' Hier muss unterschieden werden, ob eine neue Zeile eingefügt, oder am Ende des Katalogs
    ' hinzugefügt werden soll.
    If posiSort > 0 Then
      ' Zeile einfügen
      InsertRow(posiSort)
    End If

    ' Das neue Element hinzufügen
    Dim newPosi = Me.DocDetailsSource.AddNew
    ' AddNew goes through the AddingNew handler, which defaults to an Article with one unit; the
    ' type passed in replaces that default here, and the units are set below to match it.
    newPosi.LineType = lineType
    ' Text, Title and Total lines get zero units and every other type gets one; for example, Text
    ' gives 0 and Article gives 1.
    If CanChangeLineType(newPosi.LineType) Then
      newPosi.PartUnits = Decimal.Zero
    Else
      newPosi.PartUnits = 1
    End If

    If posiSort > 0 Then
      ' Zeile einfügen
      newPosi.PosiSort = posiSort
    End If

    ' Re-sorting and renumbering make the grid show the new line in its final place before it is
    ' selected.
    DocDetailsSource.Sort = "PosiSort"
    DocDetailsSource.RefreshPosiNbr()

    ' Text-module inserts open the selection dialog with an empty search; a cancelled or blank
    ' choice leaves PartName unchanged.
    If IsTextModule Then
      UIServices.SetBusyState()
      Dim mod1 = GetTextModule("")
      If Not String.IsNullOrWhiteSpace(mod1) Then
        newPosi.PartName = mod1
      End If
    End If

    ' Selecting the new line raises SelDocDet's change notification, so the bound grid row
    ' follows.
    SelDocDet = newPosi

    If dg IsNot Nothing Then
      ' Aktuellen Datensatz setzen
      dg.Focus()
      Keyboard.Focus(dg)
      ' Text lines put focus on cell 4; other types use TrySetFocusAndSelectCell.
      If lineType = Api.Invoice.LineType.Text Then
        dg.TrySetFocusCell(4)
      Else
        dg.TrySetFocusAndSelectCell()
      End If
    End If

    Return newPosi
  End Function

  ''' <summary>
  ''' Makes room at posiSort by incrementing every line at or after it, so callers can then give
  ''' that number to the new line; SelDoc must be set because its DocDetails is enumerated directly.
  ''' </summary>
  Private Sub InsertRow(posiSort As Integer)
    ' Update posiSort in DataTable 
    For Each itm In SelDoc.DocDetails.Where(Function(det) det.PosiSort >= posiSort)
      itm.PosiSort += 1
    Next
    ' Sorting again keeps the view in PosiSort order after the numbers change.
    DocDetailsSource.Sort = "PosiSort"
    DocDetailsSource.RefreshPosiNbr()
  End Sub

  ''' <summary>
  ''' Requires a selected line, which every caller checks through CanInsertLine. A container
  ''' (ObjectItem) line is removed together with its group, and any other line is removed alone.
  ''' </summary>
  Private Sub RemovePosition()

    If SelDocDet.LineType = LineType.ObjectItem Then
      Me.DocDetailsSource.RemoveGroup(SelDocDet)
    Else
      Me.DocDetailsSource.Remove(SelDocDet)
    End If

    ' Renumbers from 1 in the current enumeration order to close the gap; for example, 1, 2, 4
    ' becomes 1, 2, 3.
    Dim i = 1
    For Each itm In Me.DocDetailsSource
      itm.PosiSort = i
      i += 1
    Next
    Me.DocDetailsSource.Sort = "PosiSort"
    Me.DocDetailsSource.RefreshPosiNbr()
  End Sub

  ''' <summary>
  ''' Default for rows created through AddNew on the selected document: an Article line with one
  ''' unit; AddNewPosition overrides both values afterwards.
  ''' </summary>
  Private Sub DocDetails_AddingNew(sender As Object, e As AddingNewEventArgs)
    Dim newDet As New DocDetail
    newDet.LineType = LineType.Article
    newDet.PartUnits = 1
    e.NewObject = newDet
  End Sub

  ''' <summary>
  ''' Diese Methode wird von den Child ContainerDetailsViewModels verwendet, um den Textmodul auszuwählen.
  ''' Dieser muss allerdings direkt am BaseDataManager am InvoiceDetialsViewModel verfügbar sein.
  ''' </summary>
  ''' <param name="selectedText">Der Suchtext für die Auswahl des Textmoduls.</param>
  ''' <returns>Den angewählten Text. Sollte kein Text ausgewählt worden sein, wird ein leerer Text (keinen Nothing) zurückgegeben.</returns>
  Friend Function GetTextModule(selectedText As String) As String
    ' The dialog is bound to BaseDataManager.TextBlocks, and its search is prefilled with the
    ' trimmed selectedText, so selectedText must not be Nothing.
    Dim textBlockWindow = New TextModuleWindow()
    textBlockWindow.DataContext = BaseDataManager.TextBlocks
    textBlockWindow.SearchText = selectedText.Trim()
    ' ShowDialog returns a nullable Boolean, and GetValueOrDefault treats Nothing like False; a
    ' cancelled dialog or a blank result both give an empty string.
    If textBlockWindow.ShowDialog().GetValueOrDefault() AndAlso
       (Not String.IsNullOrWhiteSpace(textBlockWindow.Result)) Then
      Return textBlockWindow.Result
    Else
      Return ""
    End If
  End Function

#End Region

#Region "Commands"

  '1 = Text
  '2 = Article
  '3 = ArticleManual
  '4 = Total
  '5 = Title
  '6 = Page

#Region "Konditionen"

  ''' <summary>
  ''' Takes the line type as an Integer and casts it. Only Text, Title and Total return True. The
  ''' result sets the default units of a new line and enables the title, total and normal-format
  ''' conversions.
  ''' </summary>
  Private Function CanChangeLineType(lineType As Integer) As Boolean
    Select Case CType(lineType, Api.Invoice.LineType)
      Case Api.Invoice.LineType.Text, Api.Invoice.LineType.Title, Api.Invoice.LineType.Total
        Return True
      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Appending needs only a document and its detail list; an empty list is allowed, so lines can be
  ''' attached to an empty invoice.
  ''' </summary>
  Private Function CanAttachLine() As Boolean
    If SelDoc Is Nothing Then Return False
    If DocDetailsSource Is Nothing Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Inserting also needs at least one line and a selected line; an empty document returns False,
  ''' so the Insert methods fall back to appending.
  ''' </summary>
  Private Function CanInsertLine() As Boolean
    If SelDoc Is Nothing Then Return False
    If DocDetailsSource Is Nothing Then Return False
    If DocDetailsSource.Count = 0 OrElse SelDocDet Is Nothing Then Return False
    Return True
  End Function

#End Region

  Private _CopyLine As ICommand
  Public ReadOnly Property CopyLineCommand As ICommand
    Get
      If _CopyLine Is Nothing Then
        ' Created on first access and then cached; CanExecute needs a DataGrid parameter and a
        ' selected line.
        _CopyLine = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            CopyLine(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(CopyLineCommand))
      End If
      Return _CopyLine
    End Get
  End Property

  Private _PasteLine As ICommand
  Public ReadOnly Property PasteLineCommand As ICommand
    Get
      If _PasteLine Is Nothing Then
        _PasteLine = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            PasteLine(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            ' Paste needs a copied line but works on an empty document, because it relies on
            ' CanAttachLine.
            If _SelDocDetCopy Is Nothing Then Return False
            Return CanAttachLine()
          End Function, NameOf(PasteLineCommand))
      End If
      Return _PasteLine
    End Get
  End Property

  Private _InsertArticle As ICommand
  Public ReadOnly Property InsertArticleCommand As ICommand
    Get
      If _InsertArticle Is Nothing Then
        _InsertArticle = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            InsertArticle(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(InsertArticleCommand))
      End If
      Return _InsertArticle
    End Get
  End Property

  Private _AttachArticle As ICommand
  Public ReadOnly Property AttachArticleCommand As ICommand
    Get
      If _AttachArticle Is Nothing Then
        _AttachArticle = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            AttachArticle(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanAttachLine()
          End Function, NameOf(AttachArticleCommand))
      End If
      Return _AttachArticle
    End Get
  End Property

  Private _DeletePosition As ICommand
  Public ReadOnly Property DeletePositionCommand As ICommand
    Get
      If _DeletePosition Is Nothing Then
        _DeletePosition = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            DeletePosition(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(DeletePositionCommand))
      End If
      Return _DeletePosition
    End Get
  End Property

  Private _MoveUp As ICommand
  Public ReadOnly Property MoveUpCommand As ICommand
    Get
      If _MoveUp Is Nothing Then
        _MoveUp = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            MoveUp(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(MoveUpCommand))
      End If
      Return _MoveUp
    End Get
  End Property

  Private _MoveDown As ICommand
  Public ReadOnly Property MoveDownCommand As ICommand
    Get
      If _MoveDown Is Nothing Then
        _MoveDown = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            MoveDown(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(MoveDownCommand))
      End If
      Return _MoveDown
    End Get
  End Property

  Private _InsertText As ICommand
  Public ReadOnly Property InsertTextCommand As ICommand
    Get
      If _InsertText Is Nothing Then
        _InsertText = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            InsertText(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(InsertTextCommand))
      End If
      Return _InsertText
    End Get
  End Property

  Private _AttachText As ICommand
  Public ReadOnly Property AttachTextCommand As ICommand
    Get
      If _AttachText Is Nothing Then
        _AttachText = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            AttachText(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanAttachLine()
          End Function, NameOf(AttachTextCommand))
      End If
      Return _AttachText
    End Get
  End Property

  Private _InsertArticleManually As ICommand
  Public ReadOnly Property InsertArticleManuallyCommand As ICommand
    Get
      If _InsertArticleManually Is Nothing Then
        _InsertArticleManually = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            InsertArticleManually(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(InsertArticleManuallyCommand))
      End If
      Return _InsertArticleManually
    End Get
  End Property

  Private _AttachArticleManually As ICommand
  Public ReadOnly Property AttachArticleManuallyCommand As ICommand
    Get
      If _AttachArticleManually Is Nothing Then
        _AttachArticleManually = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            AttachArticleManually(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanAttachLine()
          End Function, NameOf(AttachArticleManuallyCommand))
      End If
      Return _AttachArticleManually
    End Get
  End Property

  Private _ChangeToTitle As ICommand
  Public ReadOnly Property ChangeToTitleCommand As ICommand
    Get
      If _ChangeToTitle Is Nothing Then
        ' Uses the parameterless command form; it is enabled only when the selected line is Text,
        ' Title or Total.
        _ChangeToTitle = New UMRelayCommand(Me.GetType.Name,
          Sub()
            ChangeToTitle()
          End Sub,
          Function()
            If Not CanInsertLine() Then Return False
            Return CanChangeLineType(SelDocDet.LineType)
          End Function, NameOf(ChangeToTitleCommand))
      End If
      Return _ChangeToTitle
    End Get
  End Property

  Private _ChangeToTotal As ICommand
  Public ReadOnly Property ChangeToTotalCommand As ICommand
    Get
      If _ChangeToTotal Is Nothing Then
        _ChangeToTotal = New UMRelayCommand(Me.GetType.Name,
          Sub()
            ChangeToTotal()
          End Sub,
          Function()
            If Not CanInsertLine() Then Return False
            Return CanChangeLineType(SelDocDet.LineType)
          End Function, NameOf(ChangeToTotalCommand))
      End If
      Return _ChangeToTotal
    End Get
  End Property

  Private _InsertPageBreak As ICommand
  Public ReadOnly Property InsertPageBreakCommand As ICommand
    Get
      If _InsertPageBreak Is Nothing Then
        _InsertPageBreak = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            InsertPageBreak(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(InsertPageBreakCommand))
      End If
      Return _InsertPageBreak
    End Get
  End Property

  Private _InsertContainer As ICommand
  Public ReadOnly Property InsertContainerCommand As ICommand
    Get
      If _InsertContainer Is Nothing Then
        _InsertContainer = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            InsertContainer(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(InsertContainerCommand))
      End If
      Return _InsertContainer
    End Get
  End Property

  Private _AttachContainer As ICommand
  Public ReadOnly Property AttachContainerCommand As ICommand
    Get
      If _AttachContainer Is Nothing Then
        _AttachContainer = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            AttachContainer(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanAttachLine()
          End Function, NameOf(AttachContainerCommand))
      End If
      Return _AttachContainer
    End Get
  End Property

  Private _BackToNormalFormat As ICommand
  Public ReadOnly Property BackToNormalFormatCommand As ICommand
    Get
      If _BackToNormalFormat Is Nothing Then
        ' Enabled for any selected line; only Text, Title and Total lines also change their type.
        _BackToNormalFormat = New UMRelayCommand(Me.GetType.Name,
          Sub()
            BackToNormalFormat()
          End Sub,
          Function()
            Return CanInsertLine()
          End Function, NameOf(BackToNormalFormatCommand))
      End If
      Return _BackToNormalFormat
    End Get
  End Property

  Private _InsertTextModule As ICommand
  Public ReadOnly Property InsertTextModuleCommand As ICommand
    Get
      If _InsertTextModule Is Nothing Then
        _InsertTextModule = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            InsertTextModule(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanInsertLine()
          End Function, NameOf(InsertTextModuleCommand))
      End If
      Return _InsertTextModule
    End Get
  End Property

  Private _AttachTextModule As ICommand
  Public ReadOnly Property AttachTextModuleCommand As ICommand
    Get
      If _AttachTextModule Is Nothing Then
        _AttachTextModule = New UMRelayCommand(Of Object)(
          Me.GetType.Name,
          Sub(dg As Object)
            AttachTextModule(TryCast(dg, DataGrid))
          End Sub,
          Function(dg As Object)
            If Not TypeOf (dg) Is DataGrid Then Return False
            Return CanAttachLine()
          End Function, NameOf(AttachTextModuleCommand))
      End If
      Return _AttachTextModule
    End Get
  End Property

  Private _ExportExcel As ICommand
  Public ReadOnly Property ExportExcelCommand As ICommand
    Get
      If _ExportExcel Is Nothing Then
        ' Uses a typed DataGrid parameter and is always executable; ExcelExport ignores a Nothing
        ' grid.
        _ExportExcel = New UMRelayCommand(Of DataGrid)(
          Me.GetType.Name,
          Sub(dg As DataGrid)
            ExcelExport(dg)
          End Sub,
          Function(dg As DataGrid)
            Return True
          End Function, NameOf(ExportExcelCommand))
      End If
      Return _ExportExcel
    End Get
  End Property

#Region "Functionality"

  ''' <summary>
  ''' Methode kopiert eine Position bzw. den Container und alle Position, die zur Container hinzugefügt sind.
  ''' </summary>
  ''' <param name="dg"></param>
  Sub CopyLine(dg As DataGrid)
    ' Only the first line of the group returned by GetGroupOfRow is shallow-copied; for container
    ' lines, PasteLine adds the related lines through InsertRelatedParts.
    UIServices.SetBusyState()

    If Not CanInsertLine() Then Exit Sub

    If dg IsNot Nothing Then
      ' beendet den im Grid laufenden Edit Mode, falls vorhanden.
      dg.CommitEdit(DataGridEditingUnit.Row, True)
    End If
    If SelDocDet IsNot Nothing Then
      SelDocDet.EndEdit()
    End If

    Dim selDet = Me.DocDetailsSource.GetGroupOfRow(SelDocDet)
    ' An empty group copies nothing, and any earlier copy is kept.
    If selDet.Count = 0 Then Exit Sub

    ' Copy Line
    _SelDocDetCopy = selDet(0).ShallowCopy(Of DocDetail)()

    If dg IsNot Nothing Then
      dg.Focus()
      dg.TrySetFocusCell()
    End If
  End Sub

  ''' <summary>
  ''' Methode fügt eine kopierte Position ein.
  ''' </summary>
  ''' <param name="dg"></param>
  Sub PasteLine(dg As DataGrid)
    UIServices.SetBusyState()

    ' The copy is checked before the guard so that the disabled state of PasteLineCommand is also
    ' enforced on direct calls.
    If _SelDocDetCopy Is Nothing Then Exit Sub
    If Not CanAttachLine() Then Exit Sub

    If dg IsNot Nothing Then
      ' beendet den im Grid laufenden Edit Mode, falls vorhanden.
      dg.CommitEdit(DataGridEditingUnit.Row, True)
    End If
    If SelDocDet IsNot Nothing Then
      SelDocDet.EndEdit()
    End If

    Dim posiSort As Integer
    If SelDocDet IsNot Nothing Then
      Dim selDet = Me.DocDetailsSource.GetGroupOfRow(SelDocDet)
      If selDet.Count = 0 Then Exit Sub
      ' The copy goes after the last line of the selected group. With a group at 3, 4, 5, the copy
      ' gets 6, and InsertRow first shifts the existing lines from 6 upward.
      _SelDocDetCopy.PosiSort = selDet(selDet.Count - 1).PosiSort + 1
      InsertRow(_SelDocDetCopy.PosiSort)
    Else
      ' Bei einer leeren Tabelle posiSort mit 0 initialisieren
      _SelDocDetCopy.PosiSort = 0
    End If

    ' The copied object itself is added, not another copy of it.
    DocDetailsSource.Add(_SelDocDetCopy)
    DocDetailsSource.Sort = NameOf(DocDetail.PosiSort)
    DocDetailsSource.RefreshPosiNbr()

    ' For a container line, the related lines are added after the container line is in the
    ' collection.
    If _SelDocDetCopy.LineType = LineType.ObjectItem Then
      DocDetailsSource.InsertRelatedParts(_SelDocDetCopy)
    End If

    ' After selecting the pasted line, the copy is cleared so the same object cannot be added to
    ' the list a second time.
    SelDocDet = _SelDocDetCopy
    ResetCopiedLine()
    If dg IsNot Nothing Then
      dg.Focus()
      dg.TrySetFocusCell()
    End If
  End Sub

  Private Sub ResetCopiedLine()
    If _SelDocDetCopy IsNot Nothing Then
      _SelDocDetCopy = Nothing
    End If
  End Sub

  Sub InsertArticle(dg As DataGrid)
    UIServices.SetBusyState()

    If Not CanAttachLine() Then Exit Sub

    ' With nothing selected or an empty list, the line is appended. Otherwise it goes before the
    ' first line of the selected group; a selected line in a group at 4, 5 gives the new article
    ' PosiSort 4.
    If Not CanInsertLine() Then
      AddNewPosition(Api.Invoice.LineType.Article, dg, False)
    Else
      Dim selDet = Me.DocDetailsSource.GetGroupOfRow(SelDocDet)
      If selDet.Count = 0 Then Exit Sub
      AddNewPosition(Api.Invoice.LineType.Article, selDet(0).PosiSort, dg, False)
    End If
  End Sub

  Sub AttachArticle(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    ' Attach always appends at the end, whatever line is selected.
    AddNewPosition(Api.Invoice.LineType.Article, dg, False)
  End Sub

  Sub DeletePosition(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanInsertLine() Then Exit Sub

    ' Sicherheitsfrage
    Dim msg = String.Format(InvoiceStrings.MsgQuestionReallyWantToDeleteSelectedLine, SelDocDet.ToString())
    ' Yes is the default button, and any other answer leaves the document unchanged.
    If System.Windows.MessageBox.Show(msg, InvoiceStrings.MsgTitleDeleteLine, System.Windows.MessageBoxButton.YesNo,
                       System.Windows.MessageBoxImage.Question, System.Windows.MessageBoxResult.Yes) <> System.Windows.MessageBoxResult.Yes Then Exit Sub

    UIHelper.SetWaitCursor()
    ' Relies on dg being a DataGrid, which DeletePositionCommand's CanExecute requires. The index
    ' is captured before removal and then clamped: with 5 rows and index 4 deleted, 4 rows remain
    ' and the selection becomes index 3.
    Dim selIndex = dg.SelectedIndex
    Me.RemovePosition()
    ' Change current row in the grid if necessary
    If selIndex = 0 Then
      dg.SelectedIndex = 0
    ElseIf selIndex > dg.Items.Count - 1 Then
      dg.SelectedIndex = dg.Items.Count - 1
    Else
      dg.SelectedIndex = selIndex
    End If
    dg.TrySetFocusCell(False)
    UIHelper.RemoveWaitCursor()
  End Sub

  Sub MoveUp(dg As DataGrid)
    UIServices.SetBusyState()
    ResetCopiedLine()
    If Not CanInsertLine() Then Exit Sub

    If dg IsNot Nothing Then
      ' beendet den im Grid laufenden Edit Mode, falls vorhanden.
      dg.CommitEdit(DataGridEditingUnit.Row, True)
    End If
    If SelDocDet IsNot Nothing Then
      SelDocDet.EndEdit()
    End If
    ' The line is captured before the move and reassigned afterwards; if SelDocDet is still the
    ' same object, the setter's equality check makes this a no-op.
    Dim selPosi = Me.SelDocDet
    ' The collection moves the line by its PosiSort value, not by its grid index.
    Me.DocDetailsSource.MoveUp(SelDocDet.PosiSort)
    SelDocDet = selPosi
    If dg IsNot Nothing Then
      dg.Focus()
      dg.TrySetFocusCell()
    End If
  End Sub

  Sub MoveDown(dg As DataGrid)
    UIServices.SetBusyState()
    ResetCopiedLine()
    If Not CanInsertLine() Then Exit Sub

    If dg IsNot Nothing Then
      ' beendet den im Grid laufenden Edit Mode, falls vorhanden.
      dg.CommitEdit(DataGridEditingUnit.Row, True)
    End If
    If SelDocDet IsNot Nothing Then
      SelDocDet.EndEdit()
    End If
    Dim selPosi = Me.SelDocDet
    ' Mirrors MoveUp: the selection is captured and restored around the move.
    Me.DocDetailsSource.MoveDown(SelDocDet.PosiSort)
    SelDocDet = selPosi
    If dg IsNot Nothing Then
      dg.Focus()
      dg.TrySetFocusCell()
    End If
  End Sub

  Sub InsertText(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    ' Same insert-or-append rule as InsertArticle, producing a Text line with zero units.
    If Not CanInsertLine() Then
      AddNewPosition(Api.Invoice.LineType.Text, dg, False)
    Else
      Dim selDet = Me.DocDetailsSource.GetGroupOfRow(SelDocDet)
      If selDet.Count = 0 Then Exit Sub
      AddNewPosition(Api.Invoice.LineType.Text, selDet(0).PosiSort, dg, False)
    End If
  End Sub

  Sub AttachText(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    AddNewPosition(Api.Invoice.LineType.Text, dg, False)
  End Sub

  Sub InsertArticleManually(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    Dim newLine As DocDetail
    If Not CanInsertLine() Then
      ' A manual article line is created first and then filled by TakeArticleManualInfos on the
      ' returned line.
      newLine = AddNewPosition(Api.Invoice.LineType.ArticleManual, dg, False)
    Else
      Dim selDet = Me.DocDetailsSource.GetGroupOfRow(SelDocDet)
      If selDet.Count = 0 Then Exit Sub
      newLine = AddNewPosition(Api.Invoice.LineType.ArticleManual, selDet(0).PosiSort, dg, False)
    End If
    newLine.TakeArticleManualInfos()
  End Sub

  Sub AttachArticleManually(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    Dim newLine = AddNewPosition(Api.Invoice.LineType.ArticleManual, dg, False)
    ' Afterwards the grid focus is set again with selection, after TakeArticleManualInfos has
    ' filled the line.
    newLine.TakeArticleManualInfos()
    If dg IsNot Nothing Then
      dg.TrySetFocusAndSelectCell()
    End If
  End Sub

  Sub ChangeToTitle()
    UIServices.SetBusyState()

    ResetCopiedLine()
    If Not CanInsertLine() Then Exit Sub
    If Not CanChangeLineType(SelDocDet.LineType) Then Exit Sub

    ' A blank name gets a default title text before formatting, so RtfSetFormat always has text to
    ' format.
    If String.IsNullOrWhiteSpace(SelDocDet.PartName) Then SelDocDet.PartName = "Ein Titel"
    SelDocDet.LineType = Api.Invoice.LineType.Title
    ' The name is formatted with TitleFormat, which falls back to the default font when no title
    ' font is stored.
    SelDocDet.PartName = SelDocDet.PartName.RtfSetFormat(TitleFormat)
  End Sub

  Sub ChangeToTotal()
    UIServices.SetBusyState()
    ResetCopiedLine()
    If Not CanInsertLine() Then Exit Sub
    If Not CanChangeLineType(SelDocDet.LineType) Then Exit Sub

    ' A blank name gets a default subtotal text, which is then formatted with the default font in
    ' bold.
    If String.IsNullOrWhiteSpace(SelDocDet.PartName) Then SelDocDet.PartName = "Zwischensumme"
    SelDocDet.LineType = Api.Invoice.LineType.Total
    Dim ftxt = DefaultFontSettings
    ftxt.Weight = System.Windows.FontWeights.Bold
    SelDocDet.PartName = SelDocDet.PartName.RtfSetFormat(ftxt)
  End Sub

  Sub InsertPageBreak(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    If Not CanInsertLine() Then
      AddNewPosition(Api.Invoice.LineType.PageBreak, dg, False)
    Else
      Dim selDet = Me.DocDetailsSource.GetGroupOfRow(SelDocDet)
      If selDet.Count = 0 Then Exit Sub
      AddNewPosition(Api.Invoice.LineType.PageBreak, selDet(0).PosiSort, dg, False)
    End If
    ' A page break is added like any other line, and only a blank name receives the default
    ' page-break text.
    If SelDocDet Is Nothing Then Exit Sub
    If String.IsNullOrWhiteSpace(SelDocDet.PartName) Then SelDocDet.PartName = "Seitenumbruch"
  End Sub

  Sub InsertContainer(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    If Not CanInsertLine() Then
      ' The same insert-or-append rule creates an ObjectItem line, which RemovePosition later
      ' removes as a whole group.
      AddNewPosition(Api.Invoice.LineType.ObjectItem, dg, False)
    Else
      Dim selDet = Me.DocDetailsSource.GetGroupOfRow(SelDocDet)
      If selDet.Count = 0 Then Exit Sub
      AddNewPosition(Api.Invoice.LineType.ObjectItem, selDet(0).PosiSort, dg, False)
    End If
  End Sub

  Sub AttachContainer(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    AddNewPosition(Api.Invoice.LineType.ObjectItem, dg, False)
  End Sub

  Sub BackToNormalFormat()
    UIServices.SetBusyState()

    ResetCopiedLine()
    If Not CanInsertLine() Then Exit Sub

    ' Geändertes Format rückgängig machen
    If CanChangeLineType(SelDocDet.LineType) Then SelDocDet.LineType = Api.Invoice.LineType.Text
    SelDocDet.PartName = SelDocDet.PartName.RtfSetFormat
  End Sub

  Sub InsertTextModule(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    If Not CanInsertLine() Then
      ' Passing True makes AddNewPosition open the text-module dialog and copy the choice into the
      ' new Text line.
      AddNewPosition(Api.Invoice.LineType.Text, dg, True)
    Else
      Dim selDet = Me.DocDetailsSource.GetGroupOfRow(SelDocDet)
      If selDet.Count = 0 Then Exit Sub
      AddNewPosition(Api.Invoice.LineType.Text, selDet(0).PosiSort, dg, True)
    End If
  End Sub

  Sub AttachTextModule(dg As DataGrid)
    UIServices.SetBusyState()
    If Not CanAttachLine() Then Exit Sub
    AddNewPosition(Api.Invoice.LineType.Text, dg, True)
  End Sub

  Private Sub ExcelExport(dg As DataGrid)
    If dg Is Nothing Then Exit Sub
    ' Grid contents are written out by DataGridExcelExport; a Nothing grid is ignored.
    DataGridExcelExport.ExportToExcel(dg)
  End Sub

#End Region

  ''' <summary>
  ''' Diese Methode wird von den ComboBox-Items der Textvorlagemodule und den von Child ContainerDetailsViewModels verwendet, 
  ''' um einen bestehenden Text aus ein Textmodul zu ersetzen.
  ''' </summary>
  ''' <param name="cell"></param>
  Public Sub PastTextModule(cell As RichTextBoxWrapperControl)
    UIServices.SetBusyState()
    ResetCopiedLine()
    If Not CanInsertLine() Then Exit Sub
    If BaseDataManager Is Nothing Then Exit Sub
    ' The cell's selected text becomes the dialog's search text; the chosen module's plain-text
    ' form is inserted at the caret.
    Dim text = GetTextModule(cell.SelectedText)
    If Not String.IsNullOrWhiteSpace(text) Then
      cell.CaretPosition.InsertTextInRun(text.RtfToPlainText)
      ' Moves the caret past the inserted text; a 12-character plain text moves it 12 positions
      ' forward.
      cell.CaretPosition = cell.CaretPosition.GetPositionAtOffset(text.RtfToPlainText.Length)
    End If
  End Sub

  Sub CancelChanges()
    UIServices.SetBusyState()
    ResetCopiedLine()

    If Not CanInsertLine() Then Exit Sub
    ' Only a selected line with pending changes is rolled back, and the wait cursor is shown just
    ' for the Cancel call.
    If Not SelDocDet.HasChanges Then Exit Sub
    UIHelper.SetWaitCursor()
    SelDocDet.Cancel()
    UIHelper.RemoveWaitCursor()
  End Sub


#End Region

#Region "INotifyPropertyChanged-Implementation"

  Private Sub OnPropertyChanged(propertyName As String)
    ' Raised for SelDoc, DocDetailsSource and SelDocDet.
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
  End Sub

#End Region

  Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

End Class
