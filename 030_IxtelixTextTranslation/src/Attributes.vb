''' <summary>
''' Define the description of a property, 
''' which is a <see cref="Ixtelix.TextTranslation.TxDescriptionAttribute"/> type attribute.
''' </summary>
<AttributeUsage(AttributeTargets.All)> Public NotInheritable Class TxDescriptionAttribute
    Inherits ComponentModel.DescriptionAttribute
    ''' <summary>
    ''' Construktor
    ''' </summary>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <remarks>Zeigt die Beschreibung eines Properties an</remarks>
    Public Sub New(ByVal recordNumber As Integer,
                   ByVal index As Integer,
                   ByVal defaultValue As String)
        ' The text is read once, when the attribute is built, using the product number and suffix
        ' already stored in GetLabelsMessages. If ProductNumber is not 21, 25 or 35, this throws
        ' InvalidOperationException instead of falling back to defaultValue.
        MyBase.New(GetLabelsMessages.GetLabel(recordNumber, index, defaultValue))
    End Sub
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="productNr">Product number for file name and path</param>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <remarks>Zeigt die Beschreibung eines Properties an</remarks>
    Public Sub New(ByVal productNr As Integer,
                   ByVal recordNumber As Integer,
                   ByVal index As Integer,
                   ByVal defaultValue As String)
        ' This sets the shared GetLabelsMessages.ProductNumber, and the value stays for later
        ' lookups that pass no product number. Changing it also resets the shared suffix to that
        ' product's default.
        MyBase.New(GetLabelsMessages.GetLabel(productNr,  recordNumber, index, defaultValue))
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="productNr">Product number for file name and path</param>
    ''' <param name="fileNameSuffix">Optional, to read different labels</param>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <remarks>Zeigt die Beschreibung eines Properties an</remarks>
    Public Sub New(ByVal productNr As Integer,
                   ByVal fileNameSuffix As String,
                   ByVal recordNumber As Integer,
                   ByVal index As Integer,
                   ByVal defaultValue As String)
        ' The given suffix replaces the shared one and stays for later calls. Nothing or blank
        ' selects the file without a suffix part, such as "lbl_D.txt".
        MyBase.New(GetLabelsMessages.GetLabel(productNr, fileNameSuffix, recordNumber, index, defaultValue))
    End Sub
End Class
''' <summary>
''' Display the name of the property, 
''' which is a <see cref="Ixtelix.TextTranslation.TxDisplayNameAttribute"/> type attribute.
''' </summary>
<AttributeUsage(AttributeTargets.All)> Public Class TxDisplayNameAttribute
    Inherits ComponentModel.DisplayNameAttribute
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <remarks>Zeigt den Namen einer Eigenschaft im Eigenschaftsfenser an</remarks>
    Public Sub New(ByVal recordNumber As Integer,
                   ByVal index As Integer,
                   ByVal defaultValue As String)
        ' This behaves like the description overload: one lookup when the attribute is built,
        ' using the shared product number, which must already be valid.
        MyBase.New(GetLabelsMessages.GetLabel(recordNumber, index, defaultValue))
    End Sub
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="productNr">Product number for file name and path</param>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <remarks>Zeigt den Namen einer Eigenschaft im Eigenschaftsfenser an
    ''' ProductNumber hinzugefügt, um die passende Datei zu finden
    ''' </remarks>
    Public Sub New(ByVal productNr As Integer,
                   ByVal recordNumber As Integer,
                   ByVal index As Integer,
                   ByVal defaultValue As String)
        ' This changes the shared product number for every later lookup, and resets the suffix
        ' when the number differs.
        MyBase.New(GetLabelsMessages.GetLabel(productNr, recordNumber, index, defaultValue))
    End Sub
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="productNr">Product number for file name and path</param>
    ''' <param name="fileNameSuffix">Optional, to read different labels</param>
    ''' <param name="recordNumber">Indicates the text/message that is read for the translation.</param>
    ''' <param name="index">Index of the line that is read and displayed.</param>
    ''' <param name="defaultValue">Standard value</param>
    ''' <remarks>Zeigt den Namen einer Eigenschaft im Eigenschaftsfenser an
    ''' ProductNumber hinzugefügt, um die passende Datei zu finden
    ''' Weitere Möglichkeit Fileendung einzutragen
    ''' </remarks>
    Public Sub New(ByVal productNr As Integer,
                   ByVal fileNameSuffix As String,
                   ByVal recordNumber As Integer,
                   ByVal index As Integer,
                   ByVal defaultValue As String)
        ' The explicit suffix is applied after the product number, so it wins over that product's
        ' default suffix.
        MyBase.New(GetLabelsMessages.GetLabel(productNr, fileNameSuffix, recordNumber, index, defaultValue))
    End Sub
End Class
