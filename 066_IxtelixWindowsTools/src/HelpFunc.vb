Imports System.Deployment.Application
Imports System.Globalization
Imports System.IO
Imports System.Security
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms
Imports System.Windows.Media

Public NotInheritable Class HelpFunc

    Private Shared ReadOnly internalSyncObject As New Object

    Private Sub New()
        ' It is a utility class
    End Sub

    ''' <summary>
    ''' Converte il valore in una stringa utilizzabile come nome di variabile o proprietà
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks>
    ''' Sono ammessi solo caratteri alfa-numerici
    ''' </remarks>
    Public Shared Function CleanupString(value As String) As String
        ' Only ASCII letters and digits survive, so accented letters and underscores are removed
        ' as well, e.g. "My Grid-1" becomes "MyGrid1".
        If String.IsNullOrWhiteSpace(value) Then
            Return ""
        End If

        Return Regex.Replace(value, "[^A-Za-z0-9]", "")
    End Function

#Region "DATA PATH"

    ''' <summary>
    ''' Gets the local user application data path.
    ''' </summary>
    ''' <remarks>Similar to LocalUserAppDataPath, but does not store settings in version-specific subdirectories.</remarks>
    Public Shared ReadOnly Property LocalUserAppDataPath() As String
        Get
            Try
                ' For a ClickOnce deployment the DataDirectory value is used when present.
                ' Otherwise the path falls back to LocalApplicationData\CompanyName\ProductName.
                If ApplicationDeployment.IsNetworkDeployed Then
                    Dim dataDir = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)

                    If dataDir IsNot Nothing Then
                        Return dataDir
                    End If
                End If
            Catch ex As Exception
                ' Security and critical exceptions propagate. Any other failure is ignored and the
                ' local path is used instead.
                If IsSecurityOrCriticalException(ex) Then
                    Throw
                End If
            End Try
            ' Each read of the property checks for the directory and creates it when it is
            ' missing.
            Return GetDataPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
        End Get
    End Property

    Private Shared Function GetDataPath(basePath As String) As String
        Dim pathFormat As String = "{0}\{1}\{2}"
        Dim companyName As String = Application.CompanyName
        Dim productName As String = Application.ProductName
        ' Both names come from the running application, so every program using this library gets
        ' its own folder.
        Dim dataPath As String = String.Format(CultureInfo.CurrentCulture, pathFormat, basePath, companyName, productName)

        'Questo meccanismo può generare un'eccezzione in entrambi i metodi se
        'la directory viene contemporaneamente creata da due istanze diverse 
        '(accesso concorrente)
        SyncLock internalSyncObject
            ' The lock only serializes threads within this process. Two processes can still race
            ' here.
            If Not Directory.Exists(dataPath) Then
                Directory.CreateDirectory(dataPath)
            End If
        End SyncLock

        Return dataPath
    End Function

#End Region

#Region "EXCEPTION "

    Private Shared Function IsCriticalException(ex As Exception) As Boolean
        ' Exceptions of these types are rethrown by LocalUserAppDataPath instead of being ignored.
        Return TypeOf ex Is NullReferenceException OrElse
                                             TypeOf ex Is StackOverflowException OrElse
                                             TypeOf ex Is OutOfMemoryException OrElse
                                             TypeOf ex Is Threading.ThreadAbortException OrElse
                                             TypeOf ex Is IndexOutOfRangeException OrElse
                                             TypeOf ex Is AccessViolationException
    End Function

    Private Shared Function IsSecurityOrCriticalException(ex As Exception) As Boolean
        Return TypeOf ex Is SecurityException OrElse IsCriticalException(ex)
    End Function

#End Region


#Region "SHAPE FUNCTIONS"

    ''' <summary>
    ''' Convert a Point measure to its Pixel value.
    ''' </summary>
    ''' <param name="pixel">A <see cref="Double"/></param>
    ''' <param name="visual">A <see cref="Visual"/> object. Can be Nothing</param>
    ''' <returns>A <see cref="Double"/> value. 0 if no conversion has taken.</returns>
    ''' <remarks>If parameter visual is nothing then standard value of 96 Pixel per Inch is assumed, 
    ''' otherwise we use its Dpi Scale.</remarks>
    Public Shared Function PixelToPoint(pixel As Double, Optional visual As Visual = Nothing) As Double
        ' Negative input returns 0 rather than a negative size.
        If pixel < 0 Then
            Return 0
        End If

        'Se visual è nothing, deduciamo che il risultato debe essere basato ai valori di riferimento del sistema,
        'cioè 96 Pixel per Inch, ovvero (96/72 chiaramente)
        If visual Is Nothing Then
            ' At the default 96 DPI, 96 pixels give 72 points.
            Return (pixel * 72.0 / 96.0)
        End If

        'Se abbiamo un visual, allora ricaviamo il suo DPI Scale e lo usiamo come
        'riferimento per il calcolo del rapporto Pixel su Inch (cioè PixelsPerInchX)
        Dim dpi As System.Windows.DpiScale = VisualTreeHelper.GetDpi(visual)
        ' Only the horizontal DPI is used, e.g. at 144 pixels per inch, 144 pixels give 72 points.
        Return pixel * 72.0 / dpi.PixelsPerInchX
    End Function

    ''' <summary>
    ''' Convert a Point value to its Pixel measure.
    ''' </summary>
    ''' <param name="point">A <see cref="Double"/></param>
    ''' <param name="visual">A <see cref="Visual"/> Object.Can be Nothing</param>
    ''' <returns>A <see cref="Double"/> value. 0 if no conversion has taken.</returns>
    ''' <remarks>If parameter visual is nothing then standard value of 96/72 PtoPRatio is assumed, 
    ''' otherwise we use its Dpi Scale.</remarks>
    Public Shared Function PointToPixel(point As Double, Optional visual As Visual = Nothing) As Double
        If point < 0 Then
            Return 0
        End If

        'Se visual è nothing, deduciamo che il risultato debe essere basato ai valori di riferimento del sistema,
        'cioè 96 Pixel per Inch, ovvero (96/72 chiaramente)
        If visual Is Nothing Then
            ' At 96 DPI, 12 points give 16 pixels.
            Return point * (96.0 / 72.0)
        End If

        'Se abbiamo un visual, allora ricaviamo il suo DPI Scale e lo usiamo come
        'riferimento per il calcolo del rapporto Pixel su Inch (cioè PixelsPerInchX)
        Dim dpi As System.Windows.DpiScale = VisualTreeHelper.GetDpi(visual)
        ' At 120 pixels per inch, 12 points give 20 pixels; the vertical DPI is ignored.
        Return point * (dpi.PixelsPerInchX / 72.0)
    End Function

#End Region


End Class
