' Provides extension methods that read document-parameter settings: the customer type number kept
' in the application settings, the highest and already existing document, invoice and account
' numbers, and the RTF header and footer texts, plus German display labels for invoice-run types
' and statuses. Number lookups go from a DocParam through a cutoff date, derived from a configured
' number of days, into SQL built by CreateFilterFunctions and run on the shared GallanixDataSet
' instance. The settings manager for those cutoff dates is taken from the first DocParam that
' supplies one and then kept in a module field shared by all later calls.
Imports Api.Financial
Imports Api.ContainersCleaning
Imports Ixtelix.Windows.Tools
Imports Gallanix.Dal

Module DocParamExtensions

#Region "Private Fields"

    ''' <summary>
    ''' Filled lazily by GetLastDate4Check or GetLastDate4CheckGaps from the DocParam they receive;
    ''' once set it is never replaced, so later calls use this manager whatever DocParam they get.
    ''' The customer type accessors do not use it and look the manager up on every call.
    ''' </summary>
    Private appSettingsMngr As AppSettings.AppSettingsManager

#End Region

#Region "Internal Methods"

    ''' <summary>
    ''' Zugriff auf den Debitorentyp aus den Applikationseinstellungen.
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <returns>Debitorentyp</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function GetCustTypeNr(docParam As DocParam) As Integer
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")

        ' The manager is reached through DocParam.Manager.Application; a missing manager or one of
        ' another type gives Nothing from TryCast and ends in the exception below.
        Dim settingsManager = TryCast(docParam.Manager.Application.AppSettingsManager, AppSettings.AppSettingsManager)
        If settingsManager Is Nothing _
            Then Throw New ArgumentNullException("The App Settings Manager is missing.")

        Return AppSettings.AppSettingsHelper.GetCustomerTypeNbr(settingsManager)
    End Function

    ''' <summary>
    ''' Bestimmen des Debitorentyps aus den Applikationseinstellungen.
    ''' </summary>
    ''' <param name="docParam"></param>
    <Runtime.CompilerServices.Extension>
    Friend Sub SetCustTypeNr(docParam As DocParam, value As Integer)
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")

        Dim settingsManager = TryCast(docParam.Manager.Application.AppSettingsManager, AppSettings.AppSettingsManager)
        If settingsManager Is Nothing _
            Then Throw New ArgumentNullException("The App Settings Manager is missing.")

        ' Writes through the same manager lookup that GetCustTypeNr reads through; the value is
        ' handed to AppSettingsHelper unchanged.
        AppSettings.AppSettingsHelper.SetCustomerTypeNbr(settingsManager, value)


    End Sub

    ''' <summary>
    ''' Bestimmen der höchsten benutzten Belegnummer aus allen Mandanten
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <returns>Letzte genutzte Beleg- oder Rechnungs- oder Gutschriftennummer. -1 bei Fehler</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function GetLastUsedNumber(docParam As DocParam, searchBy As DocSearchBy, Optional resetList As Boolean = False) As Integer
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")

        ' A number kind is accepted when either its own flag (UseDocNbr, UseInvNbr, UseAccNbr) or
        ' its central flag is set; only when both are False does it throw. Any DocSearchBy value
        ' other than these three kinds is rejected before the used numbers are collected.
        Select Case searchBy

            Case DocSearchBy.DocNbr
                If Not docParam.UseDocNbr AndAlso Not docParam.DocNbrCentral Then _
                    Throw New ArgumentException("DocParam doesn't allow automatic DocNr generation.")

            Case DocSearchBy.InvNbr
                If Not docParam.UseInvNbr AndAlso Not docParam.InvNbrCentral Then _
                    Throw New ArgumentException("DocParam doesn't allow automatic InvNr generation.")

            Case DocSearchBy.AccNbr
                If Not docParam.UseAccNbr AndAlso Not docParam.AccNbrCentral Then _
                    Throw New ArgumentException("DocParam doesn't allow automatic AccNr generation.")

            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select

        ' Alle gebrauchten Nummern sammeln
        Dim usedNumbers = docParam.GetUsedNbrsExists(searchBy, resetList)

        Dim maxNumber As Integer
        ' An empty collection gives -1, so callers can tell "nothing used yet" from a real number;
        ' otherwise the maximum is returned, e.g. used numbers 1001, 1005 and 1003 give 1005.
        ' resetList is only passed on to GetUsedNbrsExists.
        If usedNumbers.Count = 0 _
            Then maxNumber = -1 _
            Else maxNumber = usedNumbers.Max

        Return maxNumber
    End Function

    ''' <summary>
    ''' Den Bereich an benutzten Nummern überprüfen
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <param name="searchBy"></param>
    ''' <param name="number"></param>
    ''' <returns>TRUE = Nummer existiert</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function ExistsNumber(docParam As DocParam,
                                 searchBy As DocSearchBy,
                                 number As String,
                                 Optional resetList As Boolean = False) As Boolean
        ' A missing DocParam or blank number gives False here instead of an exception, unlike
        ' GetLastUsedNumber.
        If docParam Is Nothing Then Return False
        If String.IsNullOrWhiteSpace(number) Then Return False

        Dim usedNumbers = docParam.GetUsedNbrsExists(searchBy, resetList)
        ' Text that is not a whole number makes CInt throw, so a non-numeric number string ends in
        ' an exception rather than False.
        Dim nr = CInt(number)

        ' The check runs against whatever collection GetUsedNbrsExists returns for this kind, with
        ' resetList passed on.
        Return usedNumbers.Contains(nr)
    End Function

    ''' <summary>
    ''' Von der DB aus, an benutzten Nummern überprüfen
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <param name="searchBy"></param>
    ''' <param name="number"></param>
    ''' <returns>TRUE = Nummer existiert</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function ExistsNumberServer(docParam As DocParam, searchBy As DocSearchBy, number As String) As Boolean
        If docParam Is Nothing Then Return False
        If String.IsNullOrWhiteSpace(number) Then Return False

        Dim lastDay = GetLastDate4Check(docParam, searchBy)
        ' GetLastDate4Check returns Nothing, the default DateTime, when the configured repetition
        ' period is zero or negative, and that case counts as "not existing". A period that
        ' reaches or exceeds the days elapsed since year 1 is clamped to the same default value,
        ' so it also yields False.
        If lastDay = Nothing Then Return False

        Dim rslt = GallanixDataSet.GetInstance.ExecuteScalar(
            CreateFilterFunctions.GetSelectDocHdrExistsNr(searchBy, number, lastDay))

        ' Any non-null scalar, even zero or an empty string, counts as an existing number; only no
        ' row (Nothing) or a database NULL gives False.
        If rslt Is Nothing OrElse DBNull.Value.Equals(rslt) _
            Then Return False _
            Else Return True
    End Function

    ''' <summary>
    ''' Alle benutzten Nummern für Docs, die nicht Archiviert werden.
    ''' Docs dürfen nicht überschreiben werden, falls noch nicht archiviert)
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <param name="searchBy">InvNumbers, DocNumbers, AccNumbers oder alle</param>
    ''' <param name="forGaps">True = Zeitraum der Prüfung auf übersprungene Nummern / False = Wiederholungsperiode</param>
    ''' <returns>Liste von Nummern</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function GetUsedNumbers(docParam As DocParam, searchBy As DocSearchBy, Optional forGaps As Boolean = False) As List(Of Integer)
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")

        Dim lastDay As Date
        ' forGaps picks the single period for the skipped-number check instead of the per-kind
        ' repetition period. Both helpers return the default DateTime when their period is not
        ' positive, and here that value goes into the query as it is, unlike in
        ' ExistsNumberServer.
        If forGaps _
            Then lastDay = GetLastDate4CheckGaps(docParam) _
            Else lastDay = GetLastDate4Check(docParam, searchBy)

        Dim usedNumbers As New List(Of Integer)

        ' The query is limited to the cutoff date and to the range from GetStartNbr and GetEndNbr
        ' for this kind; Using closes the reader even when a conversion below throws.
        Using rdr = GallanixDataSet.GetInstance.ExecuteReader(CreateFilterFunctions.GetSelectUsedNbrs(searchBy,
                                                                              lastDay,
                                                                              docParam.GetStartNbr(searchBy),
                                                                              docParam.GetEndNbr(searchBy)), 120)
            If rdr.HasRows Then
                While rdr.Read
                    ' Column 0 is read as text: blank values are skipped, non-numeric text makes
                    ' CInt throw and ends the whole call, and a number found in several rows is
                    ' added once per row.
                    Dim s = rdr.GetString(0)
                    If Not String.IsNullOrWhiteSpace(s) Then usedNumbers.Add(CInt(s))
                End While
            End If
        End Using

        Return usedNumbers
    End Function

    ''' <summary>
    ''' Turns the repetition period configured for the number kind, counted in days, into the
    ''' earliest date still checked: today minus that many days, e.g. a period of 365 gives the day
    ''' 365 days before today.
    ''' </summary>
    Private Function GetLastDate4Check(docParam As DocParam, searchBy As DocSearchBy) As DateTime
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")
        If appSettingsMngr Is Nothing Then appSettingsMngr = TryCast(docParam.Manager.Application.AppSettingsManager, AppSettings.AppSettingsManager)
        If appSettingsMngr Is Nothing Then Throw New InvalidOperationException("AppSettingsManager nicht gefunden.")

        Dim appRepetitionPeriod As Integer
        Select Case searchBy
            Case DocSearchBy.DocNbr
                appRepetitionPeriod = AppSettings.AppSettingsHelper.GetDocNrRepetitionPeriod(appSettingsMngr)
            Case DocSearchBy.InvNbr
                appRepetitionPeriod = AppSettings.AppSettingsHelper.GetInvNrRepetitionPeriod(appSettingsMngr)
            Case DocSearchBy.AccNbr
                appRepetitionPeriod = AppSettings.AppSettingsHelper.GetAccNrRepetitionPeriod(appSettingsMngr)
            Case Else
                Throw New InvalidOperationException("Invalid search Type.")
        End Select

        'oder. Fehler
        If appRepetitionPeriod <= 0 Then Return Nothing

        'Use day number since 0001.01.01 - and limit to repetition period
        Dim nrOfDay = CInt(DateDiff(DateInterval.Day, New Date(1, 1, 1), Date.Today))
        ' The clamp keeps DateAdd from going before the earliest representable date, where it
        ' would throw; a larger period therefore yields the first day of year 1, the same value as
        ' Nothing.
        If nrOfDay < appRepetitionPeriod Then appRepetitionPeriod = nrOfDay

        ' Date.Today carries no time of day, so the cutoff is a whole day and moves forward once
        ' per day.
        Return DateAdd(DateInterval.Day, -appRepetitionPeriod, Date.Today)
    End Function

    ''' <summary>
    ''' Letztes Datum für die Prüfung auf übersprungene Nummern.
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <returns></returns>
    Private Function GetLastDate4CheckGaps(docParam As DocParam) As DateTime
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")
        If appSettingsMngr Is Nothing Then appSettingsMngr = TryCast(docParam.Manager.Application.AppSettingsManager, AppSettings.AppSettingsManager)
        If appSettingsMngr Is Nothing Then Throw New InvalidOperationException("AppSettingsManager nicht gefunden.")

        ' The number of days checked for skipped numbers is one setting shared by all number
        ' kinds, so no search type is needed; zero or less returns the default DateTime.
        Dim appRepetitionPeriod = AppSettings.AppSettingsHelper.GetNumberOfDaysToCheckSkipped(appSettingsMngr)
        If appRepetitionPeriod <= 0 Then Return Nothing

        'Use day number since 0001.01.01 - and limit to repetition period
        Dim nrOfDay = CInt(DateDiff(DateInterval.Day, New Date(1, 1, 1), Date.Today))
        ' Same clamp as in GetLastDate4Check, so a very large setting yields the first day of year
        ' 1.
        If nrOfDay < appRepetitionPeriod Then appRepetitionPeriod = nrOfDay

        Return DateAdd(DateInterval.Day, -appRepetitionPeriod, Date.Today)
    End Function

#End Region

#Region "Document Property accessors (Read only)"
    ''' <summary>
    ''' Document Kopfzeile 1.
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <returns>Header line 1.</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function GetHeaderText1(docParam As DocParam) As String
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")
        Dim result As String = ""

        If Not String.IsNullOrWhiteSpace(docParam.InvDetTopLine1) _
            Then result = docParam.InvDetTopLine1.ToRtfText
        If Not String.IsNullOrWhiteSpace(docParam.InvDetTopLine2) _
            Then result.AppendRtfText(docParam.InvDetTopLine2)

        Return result
    End Function

    ''' <summary>
    ''' Document Kopfzeile 2. 
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <returns>Header line 2.</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function GetHeaderText2(docParam As DocParam) As String
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")
        Dim result As String = ""

        If Not String.IsNullOrWhiteSpace(docParam.InvDetTopLine3) _
            Then result = docParam.InvDetTopLine3.ToRtfText
        If Not String.IsNullOrWhiteSpace(docParam.InvDetTopLine4) _
            Then result.AppendRtfText(docParam.InvDetTopLine4)

        Return result
    End Function

    ''' <summary>
    ''' Documents Fusszeile 1. 
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <returns>Footer line 1.</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function GetFooterText1(docParam As DocParam) As String
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")
        Dim footerText As String = ""

        If Not String.IsNullOrWhiteSpace(docParam.InvDetBotLine1) _
            Then footerText = docParam.InvDetBotLine1.ToRtfText
        If Not String.IsNullOrWhiteSpace(docParam.InvDetBotLine2) _
            Then footerText.AppendRtfText(docParam.InvDetBotLine2)

        Return footerText
    End Function

    ''' <summary>
    ''' Documents Fusszeile 2. 
    ''' </summary>
    ''' <param name="docParam"></param>
    ''' <returns>Footer line 2.</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function GetFooterText2(docParam As DocParam) As String
        If docParam Is Nothing Then Throw New ArgumentNullException("docParam")
        Dim footerText As String = ""

        If Not String.IsNullOrWhiteSpace(docParam.InvDetBotLine3) _
            Then footerText = docParam.InvDetBotLine3.ToRtfText
        If Not String.IsNullOrWhiteSpace(docParam.InvDetBotLine4) _
            Then footerText.AppendRtfText(docParam.InvDetBotLine4)

        Return footerText
    End Function

#End Region

End Module

Module InvoiceRunExtensions

#Region "InvoiceRunType as String"

    ''' <summary>
    ''' Von Integer auf String für ComboBoxen.
    ''' </summary>
    ''' <param name="invRunType">Integer</param>
    ''' <returns>String</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function GetInvRunTypeName(invRunType As InvoiceRunType) As String
        ' Each listed InvoiceRunType maps to a fixed German label for combo boxes; any other
        ' value, including an integer cast to the enum that names no member, gives "Unbekannt".
        Select Case invRunType
            Case InvoiceRunType.Recyclable : Return "Wertstoff/Reinigung"
            Case InvoiceRunType.Trash : Return "Kehricht"
            Case InvoiceRunType.Rent : Return "Miete"
            Case InvoiceRunType.AccountInvoice : Return "Kontorechnung"
            Case InvoiceRunType.CombinedInvoiceRun : Return "Sammelfakturalauf"
            Case InvoiceRunType.SingleInvoiceRun : Return "Einzelfakturalauf"
            Case Else : Return "Unbekannt"
        End Select
    End Function

    ''' <summary>
    ''' Von Integer auf String für ComboBoxen.
    ''' </summary>
    ''' <param name="runStatus">Integer</param>
    ''' <returns>String</returns>
    <Runtime.CompilerServices.Extension>
    Friend Function GetInvRunStatusName(runStatus As InvRunStatus) As String
        ' Only Open and Closed have labels; every other value shows "Unbekannt".
        Select Case runStatus
            Case InvRunStatus.Open : Return "Offen"
            Case InvRunStatus.Closed : Return "Geschlossen"
            Case Else : Return "Unbekannt"
        End Select
    End Function

#End Region

End Module
