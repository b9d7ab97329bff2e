' Drives a WPF dialog that bulk-creates container object items in the parts manager from a chosen
' waste type, area, object type, item type and identifier. GenerateCommand becomes executable only
' once all five selections are set and TotalAdd is positive. Executing it calls Generate, which
' uses NummerEnde to pick EndeCheck (continue after the highest existing number) or EndeUnCheck
' (fill the lowest free numbers). Both build IDs as waste code plus area code plus a zero-padded
' number, add the items and save once. On success, the window passed as the command parameter is
' closed.
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.UserManagement.UI
Imports System.Windows
Imports System.Windows.Input
Imports Api.Parts
Imports Ixtelix.Windows.Controls.Core
Imports Api.Balance
Imports Api.Address


''' <summary>
''' The setters below call the inherited OnPropertyChanged so that bound controls refresh.
''' </summary>
Public Class ContainerGeneratorViewModel : Inherits ViewModelBase

#Region "Private Properties"
    Private _app As Api.Application
    ''' <summary>
    ''' Taken from the application once in the constructor; every later read of items and every save
    ''' goes through this instance.
    ''' </summary>
    Private _partsManager As Api.Parts.PartsManager
    Private _selObjType As ObjectType
    Private _selObjtypeItem As ObjectItemType
    Private _selObjIndentifier As ObjectIdentifier
    Private _selWasteType As WasteType
    Private _selAreaCode As Area
    Private _totalAdd As Integer
    Private _nummerEnde As Boolean
    Private _identPriceCharged As Boolean
    Private _behalterActive As Boolean
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="app"></param>
    Public Sub New(app As Api.Application)
        ' Fails fast here, because the next line dereferences app and every later method depends
        ' on the parts manager.
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
        _app = app
        _partsManager = _app.PartsManager
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property App As Api.Application
        Get
            Return Me._app
        End Get
    End Property

    Public ReadOnly Property PartsManager As Api.Parts.PartsManager
        Get
            Return Me._partsManager
        End Get
    End Property

    Public Property SelWasteType As WasteType
        Get
            Return _selWasteType
        End Get
        Set(value As WasteType)
            ' Notifies only when the value really changes, which keeps bindings from looping; the
            ' other selection setters follow the same pattern.
            If Not Object.Equals(Me._selWasteType, value) Then
                Me._selWasteType = value
                OnPropertyChanged(NameOf(SelWasteType))
            End If
        End Set
    End Property

    Public Property SelArea As Area
        Get
            Return Me._selAreaCode
        End Get
        Set(value As Area)
            If Not Object.Equals(Me._selAreaCode, value) Then
                Me._selAreaCode = value
                OnPropertyChanged(NameOf(SelArea))
            End If
        End Set
    End Property

    Public Property SelObjType As ObjectType
        Get
            Return Me._selObjType
        End Get
        Set(value As ObjectType)
            If Not Object.Equals(Me._selObjType, value) Then
                Me._selObjType = value
                OnPropertyChanged(NameOf(SelObjType))
            End If
        End Set
    End Property

    Public Property SelObjtypeItem As ObjectItemType
        Get
            Return Me._selObjtypeItem
        End Get
        Set(value As ObjectItemType)
            If Not Object.Equals(Me._selObjtypeItem, value) Then
                Me._selObjtypeItem = value
                OnPropertyChanged(NameOf(SelObjtypeItem))
            End If
        End Set
    End Property

    Public Property SelObjIndentifier As ObjectIdentifier
        Get
            Return Me._selObjIndentifier
        End Get
        Set(value As ObjectIdentifier)
            If Not Object.Equals(Me._selObjIndentifier, value) Then
                Me._selObjIndentifier = value
                OnPropertyChanged(NameOf(SelObjIndentifier))
            End If
        End Set
    End Property

    Public Property TotalAdd As Integer
        Get
            Return Me._totalAdd
        End Get
        Set(value As Integer)
            If Me._totalAdd <> value Then
                Me._totalAdd = value
                OnPropertyChanged(NameOf(TotalAdd))
            End If
        End Set
    End Property

    Public Property NummerEnde As Boolean
        Get
            Return Me._nummerEnde
        End Get
        Set(value As Boolean)
            If Me._nummerEnde <> value Then
                Me._nummerEnde = value
                OnPropertyChanged(NameOf(NummerEnde))
            End If
        End Set
    End Property

    Public Property IdentpriceCharged As Boolean
        Get
            Return Me._identPriceCharged
        End Get
        Set(value As Boolean)
            ' Unlike the other setters, this one stores the value without raising PropertyChanged.
            If Me._identPriceCharged <> value Then
                Me._identPriceCharged = value
            End If
        End Set
    End Property

    Public Property BehalterActive As Boolean
        Get
            Return Me._behalterActive
        End Get
        Set(value As Boolean)
            If Me._behalterActive <> value Then
                Me._behalterActive = value
                OnPropertyChanged(NameOf(BehalterActive))
            End If
        End Set
    End Property

#End Region

#Region "Generate Objects"

    ''' <summary>
    ''' Fill-the-gaps strategy: it assigns the lowest numbers from 1 to 100000 that no existing item
    ''' with the same prefix already uses. It returns False only when the user declines to continue
    ''' after malformed IDs are reported.
    ''' </summary>
    Private Function EndeUnCheck() As Boolean

        Dim ms As MessageBoxResult
        ' Counts down once per created item, so the loop stops adding after TotalAdd items even
        ' though it walks every free number.
        Dim i As Integer = TotalAdd
        Dim nr As List(Of Integer) = Enumerable.Range(1, 100000).ToList()
        Dim iDMan As String = SelWasteType.WasteCode & SelArea.AreaCode


        ' alle vorhandenen Nummern checken, die schon bestehen
        Dim sids As List(Of String) = PartsManager.ObjectItems.Where(
                                       Function(item) item.ObjectIDMan.StartsWith(
                                            SelWasteType.WasteCode & SelArea.AreaCode)
                                        ).Select(Function(item) item.ObjectIDMan.Substring(3, Math.Min(5, item.ObjectIDMan.Length - 3))).ToList()
        ' Only suffixes that are exactly five characters long and parse as integers count as used
        ' numbers. For example, an ID whose characters from position 3 on are "00007" marks 7 as
        ' taken.
        Dim sids2 As List(Of Integer) = sids.Where(Function(s) s.Length = 5 AndAlso (Integer.TryParse(s, 0))).Select(Function(s) Integer.Parse(s)).ToList()
        ' This is the complement of sids2. It collects the suffixes that are too short or not
        ' numeric, so that they can be reported.
        Dim l = sids.Where(Function(s) s.Length <> 5 OrElse Integer.TryParse(s, 0) = False).ToList()
        If l.Count > 0 Then
            ' Shows the count of bad IDs and up to five of them with the prefix restored, then
            ' asks Yes/No whether to continue.
            ms = MessageBox.Show(String.Format(PartsStrings.MsgTxtIncorrectId,
                                         l.Count,
                                         System.Environment.NewLine & String.Join(System.Environment.NewLine, l.Take(5).Select(Function(s) iDMan & s)),
                                          System.Environment.NewLine & System.Environment.NewLine & PartsStrings.MsgTxtContinueGenerating),
                                         "Warning",
                                       MessageBoxButton.YesNo,
                                          MessageBoxImage.Exclamation)

        End If

        ' When no dialog was shown, ms keeps its default value, which is not No, so generation
        ' proceeds.
        If ms = MessageBoxResult.No Then
            Return False
        End If

        sids2.Sort()
        Dim highestNbr As Integer
        If sids2.Count > 0 Then
            highestNbr = sids2.Last
        End If


        ' Except keeps the ascending order of nr and drops used numbers. For example, if 1, 2 and
        ' 4 are taken and TotalAdd is 2, the new items get 3 and 5.
        Dim missing = nr.Except(sids2).ToList

        For Each ml In missing
            If i > 0 Then
                ' Pads to five digits, so 3 becomes "00003" and the ID becomes the prefix plus
                ' "00003".
                Dim n As String = ml.ToString.PadLeft(5, "0"c)
                Dim Id As String = SelWasteType.WasteCode & SelArea.AreaCode & n
                ' Each new item receives the ID, the area, an active flag that mirrors
                ' BehalterActive, the three selected keys and the charge flag. It is always marked
                ' as a balance item and as a single object.
                With PartsManager.ObjectItems.AddNew()
                    .ObjectIDMan = Id
                    .AreaCode = SelArea.AreaCode
                    If BehalterActive Then
                        .IsActiv = True
                    Else
                        .IsActiv = False
                    End If
                    .ObjectTypeKey = SelObjType.Key
                    .ObjectItemTypeKey = SelObjtypeItem.Key
                    .ObjectIdentifierKey = SelObjIndentifier.Key
                    .IdentPriceCharged = _identPriceCharged
                    .IsBalance = True
                    .SingleObject = True
                End With
                i -= 1
            End If
        Next

        ' All added items are persisted in a single save after the loop, not one save per item.
        PartsManager.ObjectItems.Save(False)

        Return True

    End Function


    ''' <summary>
    ''' Append strategy: it numbers new items consecutively after the highest numeric suffix already
    ''' used for this prefix, ignoring any gaps. It returns False only if the user declines after
    ''' malformed IDs are reported.
    ''' </summary>
    Private Function EndeCheck() As Boolean

        Dim ms As MessageBoxResult
        Dim i As Integer = 0
        Dim k As Integer = 0
        Dim iDMan As String = SelWasteType.WasteCode & SelArea.AreaCode

        ' alle vorhandenen Nummern checken, die schon bestehen
        Dim sids As List(Of String) = PartsManager.ObjectItems.Where(
                                       Function(item) item.ObjectIDMan.StartsWith(
                                            SelWasteType.WasteCode & SelArea.AreaCode)
                                        ).Select(Function(item) item.ObjectIDMan.Substring(3)).ToList()
        ' Here the whole remainder from position 3 is parsed, without the five-character limit
        ' that EndeUnCheck applies, so longer numeric suffixes also count.
        Dim sids2 As List(Of Integer) = sids.Where(Function(s) (Integer.TryParse(s, 0))).Select(Function(s) Integer.Parse(s)).ToList()
        Dim l = sids.Where(Function(s) Integer.TryParse(s, 0) = False).ToList()

        If l.Count > 0 Then
            ms = MessageBox.Show(String.Format(PartsStrings.MsgTxtIncorrectId,
                                         l.Count,
                                         System.Environment.NewLine & String.Join(System.Environment.NewLine, l.Take(5).Select(Function(s) iDMan & s)),
                                          System.Environment.NewLine & System.Environment.NewLine & PartsStrings.MsgTxtContinueGenerating),
                                         "Warning",
                                       MessageBoxButton.YesNo,
                                          MessageBoxImage.Exclamation)
        End If

        If ms = MessageBoxResult.No Then
            Return False
        End If

        sids2.Sort()
        ' With no valid existing number, k stays 0 and numbering starts at 1.
        If sids2.Count > 0 Then
            k = sids2.Last
        End If

        ' Worked example: if the highest existing number is 42 and TotalAdd is 3, then i runs 1 to
        ' 3 and the new numbers are 43, 44 and 45, padded to "00043" and so on.
        For p = 1 To TotalAdd
            i += 1
            Dim n As String = (k + i).ToString.PadLeft(5, "0"c)
            Dim Id As String = SelWasteType.WasteCode & SelArea.AreaCode & n
            With PartsManager.ObjectItems.AddNew()
                .ObjectIDMan = Id
                .AreaCode = SelArea.AreaCode
                If BehalterActive Then
                    .IsActiv = True
                Else
                    .IsActiv = False
                End If
                .ObjectTypeKey = SelObjType.Key
                .ObjectItemTypeKey = SelObjtypeItem.Key
                .ObjectIdentifierKey = SelObjIndentifier.Key
                .IdentPriceCharged = _identPriceCharged
                .IsBalance = True
                .SingleObject = True
            End With
        Next

        ' As in EndeUnCheck, a single save commits the whole batch.
        PartsManager.ObjectItems.Save(False)

        Return True

    End Function

#End Region

#Region "ICommand"

    Private _Generate As ICommand

    ''' <summary>
    ''' Created lazily once and cached. The command parameter is cast to Window, and CanExecute
    ''' requires all five selections plus TotalAdd greater than zero.
    ''' </summary>
    Public ReadOnly Property GenerateCommand As ICommand
        Get
            If Me._Generate Is Nothing Then
                Me._Generate = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win) Me.Generate(CType(win, Window)), Function() _
                   (Me.SelWasteType IsNot Nothing AndAlso Me.SelArea IsNot Nothing AndAlso
                    Me.SelObjType IsNot Nothing AndAlso Me.SelObjtypeItem IsNot Nothing AndAlso
                    Me.SelObjIndentifier IsNot Nothing AndAlso Me.TotalAdd > 0), NameOf(GenerateCommand))
            End If
            Return Me._Generate
        End Get
    End Property

    ''' <summary>
    ''' If the chosen strategy returns False, which happens when the user declined, no message
    ''' appears and the window stays open so the selection can be changed.
    ''' </summary>
    Private Sub Generate(win As Window)

        Dim erg As Boolean

        ' Generate Objectids
        If Me.NummerEnde Then
            erg = EndeCheck()
        Else
            erg = EndeUnCheck()
        End If

        If erg Then
            MessageBox.Show(PartsStrings.MsgTextNewContainersGenerated,
                                UI.Common.GlobalStrings.MsgTitleInformation,
                                MessageBoxButton.OK,
                                MessageBoxImage.Information)

            Me.Close(win)
        End If

    End Sub

    Private _Close As ICommand

    ''' <summary>
    ''' Always executable; the command parameter is expected to be the hosting window.
    ''' </summary>
    Public ReadOnly Property CloseCommand As ICommand
        Get
            If Me._Close Is Nothing Then
                Me._Close = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win) Me.Close(CType(win, Window)), Function() True, NameOf(CloseCommand))
            End If
            Return Me._Close
        End Get
    End Property

    Private Sub Close(win As Window)
        ' A missing window is ignored, so both commands tolerate a null command parameter.
        If win IsNot Nothing Then
            win.Close()
        End If
    End Sub

#End Region

End Class
