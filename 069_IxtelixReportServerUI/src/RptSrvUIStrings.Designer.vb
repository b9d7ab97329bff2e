Option Strict On
Option Explicit On


'''<summary>
'''  Класс ресурса со строгой типизацией для поиска локализованных строк и т.д.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class RptSrvUIStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Возвращает кэшированный экземпляр ResourceManager, использованный этим классом.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Ixtelix.ReportServer.UI.RptSrvUIStrings", GetType(RptSrvUIStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Перезаписывает свойство CurrentUICulture текущего потока для всех
    '''  обращений к ресурсу с помощью этого класса ресурса со строгой типизацией.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Не задан путь для экспорта файлов..
    '''</summary>
    Public Shared ReadOnly Property ErrorExportPathNotSpecified() As String
        Get
            Return ResourceManager.GetString("ErrorExportPathNotSpecified", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Файл не найден..
    '''</summary>
    Public Shared ReadOnly Property ErrorFileWasNotFound() As String
        Get
            Return ResourceManager.GetString("ErrorFileWasNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Ошибка при сохранении файла отчета в БД..
    '''</summary>
    Public Shared ReadOnly Property ErrorFileWasNotSaved() As String
        Get
            Return ResourceManager.GetString("ErrorFileWasNotSaved", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на При загрузке данных из базы произошла ошибка :
    '''  .
    '''</summary>
    Public Shared ReadOnly Property ErrorReportServerManagerIsMissing() As String
        Get
            Return ResourceManager.GetString("ErrorReportServerManagerIsMissing", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Сборка не найдена или не является сборкой .NET Framework : .
    '''</summary>
    Public Shared ReadOnly Property ErrorWhenLoadingAssembly() As String
        Get
            Return ResourceManager.GetString("ErrorWhenLoadingAssembly", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Режим администрирования включен..
    '''</summary>
    Public Shared ReadOnly Property InfoAdminModeActive() As String
        Get
            Return ResourceManager.GetString("InfoAdminModeActive", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Нет загруженных записей..
    '''</summary>
    Public Shared ReadOnly Property InfoNoDataLoaded() As String
        Get
            Return ResourceManager.GetString("InfoNoDataLoaded", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Добавить в избранное.
    '''</summary>
    Public Shared ReadOnly Property MnuAddToFav() As String
        Get
            Return ResourceManager.GetString("MnuAddToFav", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Добавить все отчеты группы в избранное.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpAddToFavoriteAll() As String
        Get
            Return ResourceManager.GetString("MnuGrpAddToFavoriteAll", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Удалить группу.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpDeleteGroup() As String
        Get
            Return ResourceManager.GetString("MnuGrpDeleteGroup", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Экcпорт группы отчетов.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpExport() As String
        Get
            Return ResourceManager.GetString("MnuGrpExport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Импорт группы отчетов.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpImport() As String
        Get
            Return ResourceManager.GetString("MnuGrpImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Новый внешний вызов.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpNewExternalCall() As String
        Get
            Return ResourceManager.GetString("MnuGrpNewExternalCall", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Новая группа.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpNewGroup() As String
        Get
            Return ResourceManager.GetString("MnuGrpNewGroup", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Новый отчет.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpNewReport() As String
        Get
            Return ResourceManager.GetString("MnuGrpNewReport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Новый отчет без файла.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpNewReportWithoutFile() As String
        Get
            Return ResourceManager.GetString("MnuGrpNewReportWithoutFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Вставить.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpPaste() As String
        Get
            Return ResourceManager.GetString("MnuGrpPaste", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Удалить все отчеты группы из избранного.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpRemoveFromFavoriteAll() As String
        Get
            Return ResourceManager.GetString("MnuGrpRemoveFromFavoriteAll", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Переименовать.
    '''</summary>
    Public Shared ReadOnly Property MnuGrpRename() As String
        Get
            Return ResourceManager.GetString("MnuGrpRename", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Удалить из избранного.
    '''</summary>
    Public Shared ReadOnly Property MnuRemoveFromFav() As String
        Get
            Return ResourceManager.GetString("MnuRemoveFromFav", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Копировать отчет.
    '''</summary>
    Public Shared ReadOnly Property MnuRptCopy() As String
        Get
            Return ResourceManager.GetString("MnuRptCopy", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Описание параметров отчета.
    '''</summary>
    Public Shared ReadOnly Property MnuRptDefinition() As String
        Get
            Return ResourceManager.GetString("MnuRptDefinition", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Удалить отчет.
    '''</summary>
    Public Shared ReadOnly Property MnuRptDeleteRpt() As String
        Get
            Return ResourceManager.GetString("MnuRptDeleteRpt", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Экcпорт отчета.
    '''</summary>
    Public Shared ReadOnly Property MnuRptExport() As String
        Get
            Return ResourceManager.GetString("MnuRptExport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Импорт отчета.
    '''</summary>
    Public Shared ReadOnly Property MnuRptImport() As String
        Get
            Return ResourceManager.GetString("MnuRptImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Открыть.
    '''</summary>
    Public Shared ReadOnly Property MnuRptOpen() As String
        Get
            Return ResourceManager.GetString("MnuRptOpen", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Свойства.
    '''</summary>
    Public Shared ReadOnly Property MnuRptProperties() As String
        Get
            Return ResourceManager.GetString("MnuRptProperties", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Переименовать.
    '''</summary>
    Public Shared ReadOnly Property MnuRptRename() As String
        Get
            Return ResourceManager.GetString("MnuRptRename", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Режим администрирования.
    '''</summary>
    Public Shared ReadOnly Property MnuTopAdminMode() As String
        Get
            Return ResourceManager.GetString("MnuTopAdminMode", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Экcпорт всех отчетов.
    '''</summary>
    Public Shared ReadOnly Property MnuTopExportAll() As String
        Get
            Return ResourceManager.GetString("MnuTopExportAll", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Экcпорт только стандартных отчетов.
    '''</summary>
    Public Shared ReadOnly Property MnuTopExportDefaultRpt() As String
        Get
            Return ResourceManager.GetString("MnuTopExportDefaultRpt", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Экcпорт только пользовательских отчетов.
    '''</summary>
    Public Shared ReadOnly Property MnuTopExportUserRpt() As String
        Get
            Return ResourceManager.GetString("MnuTopExportUserRpt", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Экcпорт только переменных.
    '''</summary>
    Public Shared ReadOnly Property MnuTopExportVariablesOnly() As String
        Get
            Return ResourceManager.GetString("MnuTopExportVariablesOnly", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Переводы групп отчетов.
    '''</summary>
    Public Shared ReadOnly Property MnuTopGroupsTranslate() As String
        Get
            Return ResourceManager.GetString("MnuTopGroupsTranslate", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Импорт всех отчетов.
    '''</summary>
    Public Shared ReadOnly Property MnuTopImportAll() As String
        Get
            Return ResourceManager.GetString("MnuTopImportAll", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Отчеты.
    '''</summary>
    Public Shared ReadOnly Property MnuTopMain() As String
        Get
            Return ResourceManager.GetString("MnuTopMain", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Файл не найден : .
    '''</summary>
    Public Shared ReadOnly Property MsgErrFileNotFound() As String
        Get
            Return ResourceManager.GetString("MsgErrFileNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Вы действительно хотите удалить задание на удаление группы {0}
    '''Удаление группы выполняется СУБД сразу, а удаление всех файлов в каталогах &quot;New&quot; и &quot;Листинги отчетов&quot; в фоновом режиме..
    '''</summary>
    Public Shared ReadOnly Property MsgQstnDeleteGroupPermanently() As String
        Get
            Return ResourceManager.GetString("MsgQstnDeleteGroupPermanently", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Вы действительно хотите удалить задание на удаление отчета {0}
    '''Удаление записи об отчете из БД выполняется СУБД сразу, а удаление файла в каталогах &quot;New&quot; и &quot;Листинги отчетов&quot; в фоновом режиме..
    '''</summary>
    Public Shared ReadOnly Property MsgQstnDeleteReportDefinitionPermanently() As String
        Get
            Return ResourceManager.GetString("MsgQstnDeleteReportDefinitionPermanently", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Удалять этот файл тоже?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnDeleteThisFileAlso() As String
        Get
            Return ResourceManager.GetString("MsgQstnDeleteThisFileAlso", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Вставить как подгруппу?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnInsertGroupAsSubgroup() As String
        Get
            Return ResourceManager.GetString("MsgQstnInsertGroupAsSubgroup", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Все равно сохранить?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnOverwriteExistingReportFile() As String
        Get
            Return ResourceManager.GetString("MsgQstnOverwriteExistingReportFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Действительно удалить выбранные значения из списка&quot;.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnReallyDeleteValuesFormLine() As String
        Get
            Return ResourceManager.GetString("MsgQstnReallyDeleteValuesFormLine", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Файл отчета не найден. Все равно сохранить отчет в БД?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnReportFileNotFoundStillAddCopy() As String
        Get
            Return ResourceManager.GetString("MsgQstnReportFileNotFoundStillAddCopy", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Отчет с таким кодом уже существует. Перезаписать?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnRewriteExistingReport() As String
        Get
            Return ResourceManager.GetString("MsgQstnRewriteExistingReport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Сохранить изменения?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnSaveChanges() As String
        Get
            Return ResourceManager.GetString("MsgQstnSaveChanges", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Вы действительно хотите удалить файл?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnSureDeleteFilePermanently() As String
        Get
            Return ResourceManager.GetString("MsgQstnSureDeleteFilePermanently", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Обновить места в отчетах по переводу параметров?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnUpdateParamsTextsTables() As String
        Get
            Return ResourceManager.GetString("MsgQstnUpdateParamsTextsTables", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Обновить места в отчетах по описаниям параметров?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnWantUpdateParams() As String
        Get
            Return ResourceManager.GetString("MsgQstnWantUpdateParams", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Обновить перечни таблиц в отчетах по показу / скрытию полей таблиц?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnWantUpdateTables() As String
        Get
            Return ResourceManager.GetString("MsgQstnWantUpdateTables", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Обновить места в отчетах по переводу?.
    '''</summary>
    Public Shared ReadOnly Property MsgQstnWantUpdateTexts() As String
        Get
            Return ResourceManager.GetString("MsgQstnWantUpdateTexts", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Не задан путь для загрузки файлов отчетов. Экспорт невозможен..
    '''</summary>
    Public Shared ReadOnly Property MsgRepFilesPathIsEmpty() As String
        Get
            Return ResourceManager.GetString("MsgRepFilesPathIsEmpty", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Папка для загрузки файлов отчетов не существует. Экспорт невозможен..
    '''</summary>
    Public Shared ReadOnly Property MsgRepFilesPathNotExists() As String
        Get
            Return ResourceManager.GetString("MsgRepFilesPathNotExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Не найден отчет с кодом : {0}!.
    '''</summary>
    Public Shared ReadOnly Property MsgRepWithCodeNotFound() As String
        Get
            Return ResourceManager.GetString("MsgRepWithCodeNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Удаление группы.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleDeleteGroup() As String
        Get
            Return ResourceManager.GetString("MsgTitleDeleteGroup", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Удаление отчета из БД.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleDeleteReport() As String
        Get
            Return ResourceManager.GetString("MsgTitleDeleteReport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Показ текста.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleDisplayText() As String
        Get
            Return ResourceManager.GetString("MsgTitleDisplayText", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Ошибка.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleError() As String
        Get
            Return ResourceManager.GetString("MsgTitleError", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Информация.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleInformation() As String
        Get
            Return ResourceManager.GetString("MsgTitleInformation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Не хватает исходных данных.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleInputIsMissing() As String
        Get
            Return ResourceManager.GetString("MsgTitleInputIsMissing", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Перемещение.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleMove() As String
        Get
            Return ResourceManager.GetString("MsgTitleMove", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Отчет уже существует.
    '''</summary>
    Public Shared ReadOnly Property MsgTitleReportExists() As String
        Get
            Return ResourceManager.GetString("MsgTitleReportExists", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Нельзя удалить непустую группу. Свойство &quot;Помечен на удаление&quot; уже установлено. Удаление выполнится когда все вложенные отчеты будут удалены..
    '''</summary>
    Public Shared ReadOnly Property MsgTxtCannotDeleteNotEmptyGroup() As String
        Get
            Return ResourceManager.GetString("MsgTxtCannotDeleteNotEmptyGroup", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Для корректной работы отчета необходима более новая версия CrystalReports.
    '''Или использовать линкованную сборку (prj) вместо пропитарного пакета nuget.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtCrystalReportsVersionOutdated() As String
        Get
            Return ResourceManager.GetString("MsgTxtCrystalReportsVersionOutdated", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Пожалуйста, введите дату для параметра : .
    '''</summary>
    Public Shared ReadOnly Property MsgTxtEnterDateForParam() As String
        Get
            Return ResourceManager.GetString("MsgTxtEnterDateForParam", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Пожалуйста, введите значение для параметра : .
    '''</summary>
    Public Shared ReadOnly Property MsgTxtEnterValueForParam() As String
        Get
            Return ResourceManager.GetString("MsgTxtEnterValueForParam", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Несохраненные изменения в выделенном отчете будут потеряны. Сохранить изменения?.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtHaveToSaveChanges() As String
        Get
            Return ResourceManager.GetString("MsgTxtHaveToSaveChanges", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Неправильный пароль !.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtInvalidPassword() As String
        Get
            Return ResourceManager.GetString("MsgTxtInvalidPassword", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Такой раздел {0} не найден.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtLocationNotFound() As String
        Get
            Return ResourceManager.GetString("MsgTxtLocationNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Нет строк, удовлетворяющих критериям выбора. Отчет не может быть показан..
    '''</summary>
    Public Shared ReadOnly Property MsgTxtNoRecordFoundForReport() As String
        Get
            Return ResourceManager.GetString("MsgTxtNoRecordFoundForReport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Сохранение отчета в Excel.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtSaveAsExel() As String
        Get
            Return ResourceManager.GetString("MsgTxtSaveAsExel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Сохранение отчета в PDF.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtSaveAsPdf() As String
        Get
            Return ResourceManager.GetString("MsgTxtSaveAsPdf", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Сохранение отчета в ASCII.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtSaveAsTxt() As String
        Get
            Return ResourceManager.GetString("MsgTxtSaveAsTxt", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Сохранение отчета в Word.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtSaveAsWord() As String
        Get
            Return ResourceManager.GetString("MsgTxtSaveAsWord", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Пожалуйста, выберите значение для параметра : .
    '''</summary>
    Public Shared ReadOnly Property MsgTxtSelectEntryForParam() As String
        Get
            Return ResourceManager.GetString("MsgTxtSelectEntryForParam", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Файл с исходным кодом сохранен по пути :.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtSourceCodeFileSaved() As String
        Get
            Return ResourceManager.GetString("MsgTxtSourceCodeFileSaved", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Не найден путь для экспорта, указанный в профиле и пути по умолчанию.
    '''</summary>
    Public Shared ReadOnly Property MsgTxtSpecifiedLocationNotFound() As String
        Get
            Return ResourceManager.GetString("MsgTxtSpecifiedLocationNotFound", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Отмена.
    '''</summary>
    Public Shared ReadOnly Property PrmWinBtnCancel() As String
        Get
            Return ResourceManager.GetString("PrmWinBtnCancel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Изменить путь.
    '''</summary>
    Public Shared ReadOnly Property PrmWinBtnChangePath() As String
        Get
            Return ResourceManager.GetString("PrmWinBtnChangePath", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Сохранить.
    '''</summary>
    Public Shared ReadOnly Property PrmWinBtnExport() As String
        Get
            Return ResourceManager.GetString("PrmWinBtnExport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Печать.
    '''</summary>
    Public Shared ReadOnly Property PrmWinBtnPrint() As String
        Get
            Return ResourceManager.GetString("PrmWinBtnPrint", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Показать.
    '''</summary>
    Public Shared ReadOnly Property PrmWinBtnShow() As String
        Get
            Return ResourceManager.GetString("PrmWinBtnShow", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Текущий принтер.
    '''</summary>
    Public Shared ReadOnly Property PrmWinCurrentPrinter() As String
        Get
            Return ResourceManager.GetString("PrmWinCurrentPrinter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Экспортируются следующие файлы.
    '''</summary>
    Public Shared ReadOnly Property PrmWinDebugInfoText() As String
        Get
            Return ResourceManager.GetString("PrmWinDebugInfoText", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Формат экcпорта : .
    '''</summary>
    Public Shared ReadOnly Property PrmWinExportformat() As String
        Get
            Return ResourceManager.GetString("PrmWinExportformat", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Укажите параметры отчета.
    '''</summary>
    Public Shared ReadOnly Property PrmWinGrpHeader() As String
        Get
            Return ResourceManager.GetString("PrmWinGrpHeader", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Вывод данных в Excel.
    '''</summary>
    Public Shared ReadOnly Property PrmWinOptExcelData() As String
        Get
            Return ResourceManager.GetString("PrmWinOptExcelData", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Сохранять форматирование при выводе в Excel.
    '''</summary>
    Public Shared ReadOnly Property PrmWinOptExcelFormatted() As String
        Get
            Return ResourceManager.GetString("PrmWinOptExcelFormatted", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Экcпорт в PDF.
    '''</summary>
    Public Shared ReadOnly Property PrmWinOptPdf() As String
        Get
            Return ResourceManager.GetString("PrmWinOptPdf", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Предварительный просмотр.
    '''</summary>
    Public Shared ReadOnly Property PrmWinOptPreview() As String
        Get
            Return ResourceManager.GetString("PrmWinOptPreview", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Заданный пользователем.
    '''</summary>
    Public Shared ReadOnly Property PrmWinOptUserDefinied() As String
        Get
            Return ResourceManager.GetString("PrmWinOptUserDefinied", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Экcпорт в Word.
    '''</summary>
    Public Shared ReadOnly Property PrmWinOptWord() As String
        Get
            Return ResourceManager.GetString("PrmWinOptWord", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Минусы тире из среза на местах.
    '''</summary>
    Public Shared ReadOnly Property PrmWinRemoveQuotationMarks() As String
        Get
            Return ResourceManager.GetString("PrmWinRemoveQuotationMarks", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Место хранения.
    '''</summary>
    Public Shared ReadOnly Property PrmWinStorageLocation() As String
        Get
            Return ResourceManager.GetString("PrmWinStorageLocation", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Дата создания.
    '''</summary>
    Public Shared ReadOnly Property RepFileDateCreated() As String
        Get
            Return ResourceManager.GetString("RepFileDateCreated", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Дата последнего редактирования.
    '''</summary>
    Public Shared ReadOnly Property RepFileDateEdited() As String
        Get
            Return ResourceManager.GetString("RepFileDateEdited", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Свойства.
    '''</summary>
    Public Shared ReadOnly Property RepFileDetails() As String
        Get
            Return ResourceManager.GetString("RepFileDetails", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Стандартный отчет.
    '''</summary>
    Public Shared ReadOnly Property RepFileIsDefault() As String
        Get
            Return ResourceManager.GetString("RepFileIsDefault", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Только для чтения.
    '''</summary>
    Public Shared ReadOnly Property RepFileIsReadOnly() As String
        Get
            Return ResourceManager.GetString("RepFileIsReadOnly", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Дата последнего запуска.
    '''</summary>
    Public Shared ReadOnly Property RepFileLastAccess() As String
        Get
            Return ResourceManager.GetString("RepFileLastAccess", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Избранное.
    '''</summary>
    Public Shared ReadOnly Property TabFavorites() As String
        Get
            Return ResourceManager.GetString("TabFavorites", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Главная.
    '''</summary>
    Public Shared ReadOnly Property TabMain() As String
        Get
            Return ResourceManager.GetString("TabMain", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Выберите файл отчета для импорта.
    '''</summary>
    Public Shared ReadOnly Property TitleSelectFileForImport() As String
        Get
            Return ResourceManager.GetString("TitleSelectFileForImport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Выбрать папку для сохранения файла.
    '''</summary>
    Public Shared ReadOnly Property TitleSelectSaveAsPath() As String
        Get
            Return ResourceManager.GetString("TitleSelectSaveAsPath", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на {0} - Код отчета : {1} Файл отчета : {2}.
    '''</summary>
    Public Shared ReadOnly Property ToolTipRepCodeInfo() As String
        Get
            Return ResourceManager.GetString("ToolTipRepCodeInfo", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Не задано.
    '''</summary>
    Public Shared ReadOnly Property TxtNotDefinedValue() As String
        Get
            Return ResourceManager.GetString("TxtNotDefinedValue", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Показ отчета.
    '''</summary>
    Public Shared ReadOnly Property TxtShowReport() As String
        Get
            Return ResourceManager.GetString("TxtShowReport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Подождите, пока выполняется экспорт данных.
    '''</summary>
    Public Shared ReadOnly Property TxtStatusWaitWhileExportInProgress() As String
        Get
            Return ResourceManager.GetString("TxtStatusWaitWhileExportInProgress", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Подождите, пока выполняется импорт данных.
    '''</summary>
    Public Shared ReadOnly Property TxtStatusWaitWhileImportInProgeress() As String
        Get
            Return ResourceManager.GetString("TxtStatusWaitWhileImportInProgeress", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Укажите путь для сохранения файла.
    '''</summary>
    Public Shared ReadOnly Property WinTitleChoosePathToSaveFile() As String
        Get
            Return ResourceManager.GetString("WinTitleChoosePathToSaveFile", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Свойства файла - {0}.
    '''</summary>
    Public Shared ReadOnly Property WinTitleRepFileProperties() As String
        Get
            Return ResourceManager.GetString("WinTitleRepFileProperties", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Параметры отчета - {0}.
    '''</summary>
    Public Shared ReadOnly Property WinTitleReportParameter() As String
        Get
            Return ResourceManager.GetString("WinTitleReportParameter", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Ищет локализованную строку, похожую на Укажите путь для экспорта файлов.
    '''</summary>
    Public Shared ReadOnly Property WinTitleSelectLocationForExport() As String
        Get
            Return ResourceManager.GetString("WinTitleSelectLocationForExport", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Programm: ähnelt.
    '''</summary>
    Public Shared ReadOnly Property AppTypeLabel() As String
        Get
            Return ResourceManager.GetString("AppTypeLabel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Das Programm, das die Variable setzt ähnelt.
    '''</summary>
    Public Shared ReadOnly Property AppTypeTT() As String
        Get
            Return ResourceManager.GetString("AppTypeTT", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Variable: ähnelt.
    '''</summary>
    Public Shared ReadOnly Property AppVarNameLabel() As String
        Get
            Return ResourceManager.GetString("AppVarNameLabel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Name der Variablen, beginnt mit @ ähnelt.
    '''</summary>
    Public Shared ReadOnly Property AppVarNameTT() As String
        Get
            Return ResourceManager.GetString("AppVarNameTT", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Standardwert: ähnelt.
    '''</summary>
    Public Shared ReadOnly Property DefaultValueLabel() As String
        Get
            Return ResourceManager.GetString("DefaultValueLabel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Wert, den der Parameter zu Beginn hat (auch eine @Variable) ähnelt.
    '''</summary>
    Public Shared ReadOnly Property DefaultValueTT() As String
        Get
            Return ResourceManager.GetString("DefaultValueTT", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Name Deutsch: ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ParNameD() As String
        Get
            Return ResourceManager.GetString("ParNameD", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Name Englisch: ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ParNameE() As String
        Get
            Return ResourceManager.GetString("ParNameE", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Name Französisch: ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ParNameF() As String
        Get
            Return ResourceManager.GetString("ParNameF", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Name Italienisch: ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ParNameI() As String
        Get
            Return ResourceManager.GetString("ParNameI", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Bezeichnung des Parametertyps in dieser Sprache ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ParNameHelpTT() As String
        Get
            Return ResourceManager.GetString("ParNameHelpTT", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Parametertyp: ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ParTypeLabel() As String
        Get
            Return ResourceManager.GetString("ParTypeLabel", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Sucht eine lokalisierte Zeichenfolge, die Wie der Parameter seinen Wert erhält ähnelt.
    '''</summary>
    Public Shared ReadOnly Property ParTypeTT() As String
        Get
            Return ResourceManager.GetString("ParTypeTT", resourceCulture)
        End Get
    End Property
End Class
