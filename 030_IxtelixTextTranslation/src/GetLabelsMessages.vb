Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Ixtelix.Core

''' <summary>
''' The class to read messages and labels for translation
''' </summary>
Public NotInheritable Class GetLabelsMessages
#Region "Class Declarations"

    ''' <summary>
    ''' These are shared by every caller in the process. Attributes for different products overwrite
    ''' each other's settings, so each lookup uses whatever was set last.
    ''' </summary>
    Private Shared _productNumber As Integer
    Private Shared _fileNameSuffix As String

#End Region

#Region "Class Constructor"

    ''' <summary>
    ''' Being private, no instance can be made from outside. The shared fields start as 0 and
    ''' Nothing until ProductNumber is set.
    ''' </summary>
    Private Sub New()
        SetDefaultValues()
    End Sub

#End Region

#Region "Class Properties"

    ''' <summary>
    ''' Property to define the Product number to read for the direktory path and the filename
    ''' </summary>
    ''' <remarks>Automatisch erstellter Kommentar</remarks>
    Public Shared Property ProductNumber() As Integer
        Get
            Return _productNumber
        End Get
        Set
            ' Only a real change resets the suffix. With 21 and suffix "x", setting 21 again keeps
            ' "x"; setting 25 gives "lblprinter".
            If _productNumber <> Value Then
                _productNumber = Value
                SetDefaultValues()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Optionaler Filename Suffix, um verschiedene Dateien zu lesen und die Sprache zu Lesen
    ''' </summary>
    Public Shared Property FileNameSuffix() As String
        Get
            Return _fileNameSuffix
        End Get
        Set
            _fileNameSuffix = Value
        End Set
    End Property

#End Region

#Region "Class Methods"

    ''' <summary>
    ''' Method to get Default values from variables to define the file path and name can be read 
    ''' in Designer mode and by call  the function <see cref="Ixtelix.TextTranslation.GetLabelsMessages.GetLabel(Integer, Integer, String, Boolean)"/> 
    ''' </summary>
    ''' <remarks>Automatisch erstellter Kommentar</remarks>
    Private Shared Sub SetDefaultValues()
        ' Any other number leaves the current suffix as it was.
        Select Case _productNumber
            Case 21 'Obolus
                _fileNameSuffix = "pfd"
            Case 25 'Columna
                _fileNameSuffix = "lblprinter"
            Case 35 'ExcelInterface
                _fileNameSuffix = "xli"
        End Select
    End Sub

    ''' <summary>
    ''' Get a label out of the lbl file
    ''' For the designer mode set 
    ''' the direktory and the file name infos in the attribute of the property
    ''' </summary>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <returns>String</returns>
    ''' <remarks>Automatisch erstellter Kommentar</remarks>
    Public Shared Function GetLabel(ByVal recordNumber As Integer,
                                    ByVal index As Integer,
                                    ByVal defaultValue As String) As String
        Return GetLabel(recordNumber, index, defaultValue, False)
    End Function

    ''' <summary>
    ''' Get a label out of the lbl file
    ''' </summary>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <returns>String</returns>
    ''' <remarks>Automatisch erstellter Kommentar
    ''' designMode: if any exception or value not found,
    ''' create a exception or return the default value</remarks>
    Public Shared Function GetLabel(ByVal recordNumber As Integer,
                                    ByVal index As Integer,
                                    ByVal defaultValue As String,
                                    ByVal designMode As Boolean) As String

        ' defaultValue is returned when Datadir is missing, when the label slot is empty, and
        ' outside design mode on most read errors.
        Dim ast_label As String = defaultValue
        Dim dateiname As String
        Dim iostr As String
        Dim labels As String()
        Dim label As String
        Dim zI As Integer

        Try
            ' Products 21 and 35 read the same registry key. Only their default suffixes differ.
            Select Case _productNumber
                Case 21 'Obolus
                    dateiname = GetLabelFilePath("SOFTWARE\IXTELIX\Obolus\Projekt", _fileNameSuffix)
                    If dateiname Is Nothing Then Return ast_label

                Case 25 'Columna
                    dateiname = GetLabelFilePath("SOFTWARE\IXTELIX\Anlage\Projekt", _fileNameSuffix)
                    If dateiname Is Nothing Then Return ast_label

                Case 35 'ExcelInterface
                    dateiname = GetLabelFilePath("SOFTWARE\IXTELIX\Obolus\Projekt", _fileNameSuffix)
                    If dateiname Is Nothing Then Return ast_label
                Case Else
                    ' This is rethrown by the InvalidOperationException handler, so it escapes
                    ' even when designMode is False.
                    Throw New InvalidOperationException("Product number not found. Set correctly Product number." & vbCrLf &
                                                         "21=Obolus, 25=Columna, 35=ExcelInterface" & vbCrLf &
                                                         "Propertyname: ProductNumber")
            End Select

            iostr = ""
            ' GetString sizes its buffer from iostr's length and always reads 1024 bytes, so iostr
            ' must hold at least 1024 characters first.
            gf_str_pad(iostr)
            ' The return code is ignored. If opening, seeking or reading fails, iostr stays all
            ' spaces, and the check below reports it as not found. Record n starts at byte 1024*n,
            ' so record 0 is the first one.
            GetPutStrings.GetString(dateiname, iostr, recordNumber)
            ' A blank record gives defaultValue outside design mode. In design mode it throws
            ' InvalidOperationException, which propagates.
            If String.IsNullOrWhiteSpace(iostr.Trim()) Then
                If Not designMode Then Return defaultValue
                Throw New InvalidOperationException(String.Format("Label mit der Nummer ""{0}/{1}"" konnte in der Datei ""{2}"" nicht gefunden werden.",
                                                                  recordNumber, index, dateiname))
            End If
            labels = New String() {}
            ' Record layout: characters 106-107 (1-based) hold the label count. Labels are 50
            ' characters each from character 111, so label 3 spans 211-260. Label 19 gets only 14
            ' characters, and from label 20 on Mid returns empty text.
            Dim anzahl As Integer = Integer.Parse(Mid(iostr, 106, 2), CultureInfo.InvariantCulture)
            For zI = 1 To anzahl
                label = Trim(Mid$(iostr, 111 + (zI - 1) * 50, 50))
                ' Only the capital umlauts are replaced. Lowercase ones are kept.
                label = Replace(label, "Ü", "Ue")
                label = Replace(label, "Ä", "Ae")
                label = Replace(label, "Ö", "Oe")
                ' The array is 1-based. Slot 0 stays Nothing, so index 1 is the first label.
                ReDim Preserve labels(zI)
                labels(zI) = label
            Next zI
            ' A count of 00 leaves the array empty.
            If labels.Length <= 0 Then Return defaultValue
            ' Index 0 hits the unused slot and yields defaultValue. An index above the count
            ' throws IndexOutOfRangeException, which is handled below.
            If labels(index) Is Nothing OrElse String.IsNullOrEmpty(labels(index)) Then Return defaultValue
            ast_label = labels(index)
        Catch ex As InvalidOperationException
            ' The InvalidOperationExceptions raised above (unknown product in both modes, missing
            ' record in design mode) pass through unchanged.
            Throw ex
        Catch ex As Exception
            ' Other errors, such as a non-numeric count, an index out of range or an IO error, are
            ' wrapped in design mode and replaced by defaultValue otherwise.
            If designMode Then
                Throw New InvalidOperationException("Label text not found!", ex)
            Else
                ast_label = defaultValue
            End If
        End Try
        Return ast_label
    End Function

    Private Shared Function GetLabelFilePath(ByVal projectKeyPath As String, ByVal fileNameSuffix As String) As String
        ' A missing key gives Nothing and a missing value gives "". A non-string value fails
        ' TryCast and also gives Nothing. All three make the caller return defaultValue.
        Dim dir As String = TryCast(Registry.GetValue("HKEY_LOCAL_MACHINE\" & projectKeyPath, "Datadir", ""), String)
        If String.IsNullOrWhiteSpace(dir) Then Return Nothing
        ' Example: suffix "pfd" and language "D" give "lbl_pfd_D.txt". A blank suffix gives
        ' "lbl_D.txt".
        Dim lang As String = TryCast(Registry.GetValue("HKEY_CURRENT_USER\" & projectKeyPath, "Sprache", "D"), String)
        If String.IsNullOrWhiteSpace(lang) Then lang = "D"
        If String.IsNullOrWhiteSpace(fileNameSuffix) Then
            Return System.IO.Path.Combine(dir, "lbl_" & lang & ".txt")
        End If
        Return System.IO.Path.Combine(dir, "lbl_" & fileNameSuffix & "_" & lang & ".txt")
    End Function

    ''' <summary>
    ''' Overloaded function to called from <see cref="Ixtelix.TextTranslation.TxDisplayNameAttribute"/> 
    ''' and 
    ''' <see cref="Ixtelix.TextTranslation.TxDescriptionAttribute"/> helper class.
    ''' </summary>
    ''' <param name="productNr">Product number for file name and path</param>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <returns>String</returns>
    ''' <remarks>Funktion um einen Labeltext in einer sprache zu bekommen</remarks>
    Friend Shared Function GetLabel(ByVal productNr As Integer,
                                    ByVal recordNumber As Integer,
                                    ByVal index As Integer,
                                    ByVal defaultValue As String) As String
        ' The new product number stays for all later calls.
        ProductNumber = productNr
        Return GetLabel(recordNumber, index, defaultValue)
    End Function

    ''' <summary>
    ''' Overloaded function to called from <see cref="Ixtelix.TextTranslation.TxDisplayNameAttribute"/> 
    ''' and 
    ''' <see cref="Ixtelix.TextTranslation.TxDescriptionAttribute"/> helper class.
    ''' </summary>
    ''' <param name="productNr">Product number for file name and path</param>
    ''' <param name="flNameSuffix">Optional,um verschiedene Labelgruppen zu haben</param>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <returns>String</returns>
    ''' <remarks>Funktion um einen Labeltext in einer sprache zu bekommen</remarks>
    Friend Shared Function GetLabel(ByVal productNr As Integer,
                                    ByVal flNameSuffix As String,
                                    ByVal recordNumber As Integer,
                                    ByVal index As Integer,
                                    ByVal defaultValue As String) As String
        ProductNumber = productNr
        ' This is set after ProductNumber because changing the product resets the suffix to its
        ' default.
        FileNameSuffix = flNameSuffix
        Return GetLabel(recordNumber, index, defaultValue)
    End Function
    ''' <summary>
    ''' Strings auffüllen
    ''' </summary>
    ''' <param name="ast_iostr">String, der auf 1024 Zeichen aufgefüllt wird</param>
    ''' <remarks>Strings auffüllen</remarks>
    Friend Shared Sub gf_str_pad(ByRef ast_iostr As String)

        ' Longer strings are left unchanged. Only shorter ones are padded with spaces to 1024
        ' characters.
        If Len(ast_iostr) < 1024 Then
            ast_iostr = ast_iostr & Space(1024 - Len(ast_iostr))
        End If

    End Sub
    ''' <summary>
    ''' Get a message and show it
    ''' </summary>
    ''' <param name="rowNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="parameters">Optional, Parameters in the message.</param>
    ''' <remarks>Automatisch erstellter Kommentar
    ''' FileNameSuffix, um verschiedene Dateinamen anzusteuern</remarks>
    Public Shared Function GetMsg(ByVal rowNumber As Integer, 
                                  ParamArray parameters As String()) As System.Windows.Forms.DialogResult
        Dim msg As Message = Nothing
        Dim msgParam As New MessageParameters
        Try
            msg = New Message()
            ' The dialog uses the same shared suffix as the label lookups.
            msg.FileNameSuffix = FileNameSuffix

            With msgParam
                .Number = rowNumber
                ' Only the first five parameters are used, and any extra ones are ignored. Passing
                ' Nothing explicitly leaves every value unset.
                If parameters IsNot Nothing Then
                    If parameters.Length > 0 Then .Wert1 = parameters(0)
                    If parameters.Length > 1 Then .Wert2 = parameters(1)
                    If parameters.Length > 2 Then .Wert3 = parameters(2)
                    If parameters.Length > 3 Then .Wert4 = parameters(3)
                    If parameters.Length > 4 Then .Wert5 = parameters(4)
                End If
            End With

            msg.Cursor = Cursors.Arrow
            msg.Parameters = msgParam
            msg.ShowDialog()
            Dim ret As DialogResult = msg.DialogResult
            msg.Cursor = Cursors.WaitCursor
            Return ret
        Finally
            If msg IsNot Nothing Then
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here on every path.
                msg.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Get a message box and show it
    ''' </summary>
    ''' <param name="rowNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="parameters">Optional, Parameters in the message.</param>
    ''' <remarks>Automatisch erstellter Kommentar</remarks>
    Public Shared Function GetMessageBox(ByVal rowNumber As Integer, 
                                         ParamArray parameters As String()) As System.Windows.Forms.DialogResult
        Dim msgParam As New MessageParameters
        With msgParam
            .Number = rowNumber
            If parameters IsNot Nothing Then
                If parameters.Length > 0 Then .Wert1 = parameters(0)
                If parameters.Length > 1 Then .Wert2 = parameters(1)
                If parameters.Length > 2 Then .Wert3 = parameters(2)
                If parameters.Length > 3 Then .Wert4 = parameters(3)
                If parameters.Length > 4 Then .Wert5 = parameters(4)
            End If
        End With
        Dim msg = New MessageBoxContent()
        msg.Parameters = msgParam
        Return MessageBox.Show(msg.MessageBoxProperties.text,
                               msg.MessageBoxProperties.caption,
                               msg.MessageBoxProperties.buttons,
                               msg.MessageBoxProperties.icon)


    End Function
#End Region

End Class
