Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' Classe che gestisce le informazioni relative ad una font
''' </summary>
<Serializable>
<XmlRoot()>
<XmlType()>
Public Class FontInfo
    ''' <summary>
    ''' Each typed field is paired with a string field holding its invariant-culture text.
    ''' XmlSerializer writes and reads only the string forms, since the typed properties are marked
    ''' XmlIgnore.
    ''' </summary>
    Private _brushColor As SolidColorBrush
    Private _brushColorString As String

    Private _family As FontFamily
    Private _familyString As String

    Private _stretch As FontStretch
    Private _stretchString As String

    Private _style As FontStyle
    Private _styleString As String

    Private _weight As FontWeight
    Private _weightString As String

    Private _Size As Double

    ''' <summary>
    ''' Inizializza una nuova istanza della classe senza specifiche caratteristiche
    ''' </summary>
    ''' <remarks>
    ''' Il colore del testo viene inizializzato di default col nero
    ''' </remarks>
    Public Sub New()
        ' Only the colour gets a default, so BrushColorString is filled from the start while the
        ' other string fields stay Nothing until they are set.
        Me.BrushColor = New SolidColorBrush(Colors.Black)
    End Sub

    ''' <summary>
    ''' Inizializza una nuova istanza della classe con specifiche caratteristiche
    ''' </summary>
    ''' <param name="fam">Famiglia della font</param>
    ''' <param name="sz">Dimensione della font</param>
    Public Sub New(fam As FontFamily, sz As Double)
        Me.New()
        Me.Family = fam
        Me.Size = sz
    End Sub


    ''' <summary>
    ''' Ottiene o imposta il font color
    ''' </summary>
    <XmlIgnore>
    Public Property BrushColor As SolidColorBrush
        Get
            Return Me._brushColor
        End Get
        Set(ByVal value As SolidColorBrush)
            ' Object.Equals compares brushes by reference, so a different brush with the same
            ' colour is still stored and converted again.
            If Not Object.Equals(Me._brushColor, value) Then
                Me._brushColor = value
                If Me._brushColor IsNot Nothing Then
                    ' Freezing makes the brush immutable and usable across threads. An unfrozen
                    ' brush is copied first, so the caller's own instance stays changeable.
                    If Not Me._brushColor.IsFrozen Then Me._brushColor = Me._brushColor.CloneCurrentValue()
                    If Me._brushColor.CanFreeze Then Me._brushColor.Freeze()
                End If
                ' The string field is written directly and never through BrushColorString, so the
                ' two setters do not call each other. A conversion error leaves the string Nothing
                ' while the brush keeps the new value.
                Try
                    Dim brushConv = New BrushConverter()
                    Me._brushColorString = brushConv.ConvertToInvariantString(Me.BrushColor)
                Catch ex As Exception
                    Me._brushColorString = Nothing
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ottiene o imposta il family type del carattere
    ''' </summary>
    <XmlIgnore>
    Public Property Family As FontFamily
        Get
            Return Me._family
        End Get
        Set(ByVal value As FontFamily)
            If Not Object.Equals(Me._family, value) Then
                Me._family = value
                Try
                    Dim fontFamConv = New FontFamilyConverter()
                    Me._familyString = fontFamConv.ConvertToInvariantString(Me.Family)
                Catch ex As Exception
                    Me._familyString = Nothing
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ottiene o imposta il tratto del carattere
    ''' </summary>
    <XmlIgnore>
    Public Property Stretch As FontStretch
        Get
            Return Me._stretch
        End Get
        Set(ByVal value As FontStretch)
            ' FontStretch, FontStyle and FontWeight are structures, so this check compares values,
            ' not references.
            If Not Object.Equals(value, Me._stretch) Then
                Me._stretch = value
                Try
                    Dim fontStretchConv = New FontStretchConverter()
                    Me._stretchString = fontStretchConv.ConvertToInvariantString(Me.Stretch)
                Catch ex As Exception
                    Me._stretchString = Nothing
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ottiene o imposta lo stile del carattere
    ''' </summary>
    <XmlIgnore>
    Public Property Style As FontStyle
        Get
            Return Me._style
        End Get
        Set(ByVal value As FontStyle)
            If Not Object.Equals(value, Me._style) Then
                Me._style = value
                Try
                    Dim fontStyleConv = New FontStyleConverter()
                    Me._styleString = fontStyleConv.ConvertToInvariantString(Me.Style)
                Catch ex As Exception
                    Me._styleString = Nothing
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ottiene o imposta il peso del carattere
    ''' </summary>
    <XmlIgnore>
    Public Property Weight As FontWeight
        Get
            Return Me._weight
        End Get
        Set(ByVal value As FontWeight)
            If Not Object.Equals(value, Me._weight) Then
                Me._weight = value
                Try
                    Dim fontWeightConv = New FontWeightConverter()
                    Me._weightString = fontWeightConv.ConvertToInvariantString(Me.Weight)
                Catch ex As Exception
                    Me._weightString = Nothing
                End Try
            End If
        End Set
    End Property


    ''' <summary>
    ''' Ottiene il typeface della font
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property Typeface As FamilyTypeface
        Get
            ' The family is not part of the returned typeface; only stretch, weight and style are
            ' copied.
            Return New FamilyTypeface() With {.Stretch = Me.Stretch, .Weight = Me.Weight, .Style = Me.Style}
        End Get
    End Property

    ''' <summary>
    ''' Ottiene la dimensione espressa in pixel
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property SizeInPixels As Double
        Get
            ' Size is treated as points and converted at the fixed 96 DPI, e.g. 12 becomes 16
            ' pixels.
            Return HelpFunc.PointToPixel(Me.Size)
        End Get
    End Property


    ''' <summary>
    ''' Ottiene o imposta la dimensione della font
    ''' </summary>
    <XmlAttribute()>
    Public Property Size As Double
        Get
            Return Me._Size
        End Get
        Set(value As Double)
            Me._Size = value
        End Set
    End Property

    ''' <summary>
    ''' Ottiene o imposta il codice stringa che identifica il colore della font
    ''' </summary>
    ''' <remarks>
    ''' Questo campo è denominato BrushColorString e non solo BrushColor come invece
    ''' dovrebbe per non generare un problema di conflitto di nomi.
    ''' Infatti BrushColorString è utilizzato da XmlSerializer.
    ''' </remarks>
    <XmlAttribute()>
    Public Property BrushColorString As String
        Get
            Return Me._brushColorString
        End Get
        Set(value As String)

            If Not Object.Equals(Me._brushColorString, value) Then
                Me._brushColorString = value
                Try
                    Dim brushConv = New BrushConverter()
                    ' The brush field is set directly so the BrushColor setter does not rewrite
                    ' the string. Text that cannot be converted to a solid brush leaves the brush
                    ' Nothing.
                    Me._brushColor = CType(brushConv.ConvertFromInvariantString(Me.BrushColorString), SolidColorBrush)
                    If Me._brushColor IsNot Nothing Then
                        Me._brushColor.Freeze()
                    End If
                Catch ex As Exception
                    Me._brushColor = Nothing
                End Try
            End If
        End Set
    End Property


    ''' <summary>
    ''' Ottiene o imposta il codice stringa che identifica il family type della font
    ''' </summary>
    ''' <remarks>
    ''' Questo campo è denominato FamilyString e non solo Family come invece
    ''' dovrebbe per non generare un problema di conflitto di nomi.
    ''' Infatti FamilyString è utilizzato da XmlSerializer.
    ''' </remarks>
    <XmlAttribute()>
    Public Property FamilyString As String
        Get
            Return Me._familyString
        End Get
        Set(value As String)
            If Not Object.Equals(value, Me._familyString) Then
                Me._familyString = value
                Try
                    Dim fontFamConv = New FontFamilyConverter()
                    ' On a conversion failure the family becomes Nothing while the string keeps
                    ' the text that failed.
                    Me._family = CType(fontFamConv.ConvertFromInvariantString(Me.FamilyString), FontFamily)
                Catch ex As Exception
                    Me._family = Nothing
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ottiene o imposta il codice stringa che identifica il tratto del carattere
    ''' </summary>
    ''' <remarks>
    ''' Questo campo è denominato StretchString e non solo Stretch come invece
    ''' dovrebbe per non generare un problema di conflitto di nomi.
    ''' Infatti StretchString è utilizzato da XmlSerializer.
    ''' </remarks>
    <XmlAttribute()>
    Public Property StretchString As String
        Get
            Return Me._stretchString
        End Get
        Set(value As String)
            If Not Object.Equals(Me._stretchString, value) Then
                Me._stretchString = value
                Try
                    Dim fontStretchConv = New FontStretchConverter()
                    ' Text that cannot be converted resets the field to the default value of the
                    ' structure, not to Nothing, because FontStretch is a value type.
                    Me._stretch = CType(fontStretchConv.ConvertFromInvariantString(Me.StretchString), FontStretch)
                Catch ex As Exception
                    Me._stretch = Nothing
                End Try
            End If
        End Set
    End Property


    ''' <summary>
    ''' Ottiene o imposta il codice stringa che identifica lo stile della font
    ''' </summary>
    ''' <remarks>
    ''' Questo campo è denominato StyleString e non solo Style come invece
    ''' dovrebbe per non generare un problema di conflitto di nomi.
    ''' Infatti StyleString è utilizzato da XmlSerializer.
    ''' </remarks>
    <XmlAttribute()>
    Public Property StyleString As String
        Get
            Return Me._styleString
        End Get
        Set(value As String)
            If Not Object.Equals(Me._styleString, value) Then
                Me._styleString = value
                Try
                    Dim fontStyleConv = New FontStyleConverter()
                    ' As with stretch, a failed conversion resets the style to the structure's
                    ' default value.
                    Me._style = CType(fontStyleConv.ConvertFromInvariantString(Me.StyleString), FontStyle)
                Catch ex As Exception
                    Me._style = Nothing
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ottiene o imposta il codice stringa che identifica il peso della font
    ''' </summary>
    ''' <remarks>
    ''' Questo campo è denominato WeightString e non solo Weight come invece
    ''' dovrebbe per non generare un problema di conflitto di nomi.
    ''' Infatti WeightString è utilizzato da XmlSerializer.
    ''' </remarks>
    <XmlAttribute()>
    Public Property WeightString As String
        Get
            Return Me._weightString
        End Get
        Set(value As String)
            If Not Object.Equals(Me._weightString, value) Then
                Me._weightString = value
                Try
                    Dim fontWeightConv = New FontWeightConverter()
                    ' As with stretch, a failed conversion resets the weight to the structure's
                    ' default value.
                    Me._weight = CType(fontWeightConv.ConvertFromInvariantString(Me.WeightString), FontWeight)
                Catch ex As Exception
                    Me._weight = Nothing
                End Try
            End If
        End Set
    End Property


    ''' <summary>
    ''' Imposta le proprietà FontFamily, FontSize, FontStyle, FontStretch, FontWeight, Foreground 
    ''' nell'istanza di Control passato, prendendole dalla Font passata.
    ''' </summary>
    ''' <param name="control">Un'istanza di <see cref="Control"/></param>
    ''' <param name="font">Un'istanza di <see cref="FontInfo"/></param>
    Public Shared Sub ApplyFont(control As Controls.Control, font As FontInfo)
        ' Every value is copied as stored, including a Nothing brush left by a failed
        ' conversion; a Nothing family or a size not above zero leaves the control's own value.
        If font.Family IsNot Nothing Then control.FontFamily = font.Family
        If font.Size > 0 Then control.FontSize = font.Size
        control.FontStyle = font.Style
        control.FontStretch = font.Stretch
        control.FontWeight = font.Weight
        control.Foreground = font.BrushColor
    End Sub

    ''' <summary>
    ''' Crea un'istanza di fontInfo valorizzandola in base alle proprietà di Font del controllo passato
    ''' </summary>
    ''' <param name="control">Un'istanza di <see cref="Control"/></param>
    Public Shared Function GetControlFont(control As Controls.Control) As FontInfo
        ' A Foreground that is not a SolidColorBrush gives a Nothing BrushColor. The BrushColor
        ' setter freezes a copy, not the control's brush instance.
        Dim nFont As New FontInfo With {.Family = control.FontFamily, .Size = control.FontSize, .Style = control.FontStyle,
                                        .Stretch = control.FontStretch, .Weight = control.FontWeight, .BrushColor = TryCast(control.Foreground, SolidColorBrush)}
        Return nFont
    End Function

    ''' <summary>
    ''' Trasforma le informazioni di stile della FamilyTypeface in una stringa
    ''' </summary>
    Public Shared Function TypefaceToString(ttf As FamilyTypeface) As String
        ' Stretch, weight and style are joined with hyphens, e.g. "Normal-Bold-Italic".
        Dim ris As New StringBuilder(ttf.Stretch.ToString)
        ris.Append("-")
        ris.Append(ttf.Weight.ToString)
        ris.Append("-")
        ris.Append(ttf.Style.ToString)
        Return ris.ToString
    End Function

End Class
