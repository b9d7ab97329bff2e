''' <summary>
''' Values are inserted into the common queries with String.Format: {0} is App_ID, {1} is App_Info
''' and {2} is App_Date. Callers must double single quotes first, because the values end up inside
''' SQL literals.
''' </summary>
Public Module DBInfoTblSqlStrings
#Region " Parameter "
    ''' <summary>
    ''' The SQL texts in this module spell the table name out, so changing this constant alone does
    ''' not change the statements.
    ''' </summary>
    Public Const SQL_DBINFO_TABLE_NAME As String = "ixtelix_sys_dbinfo"
    Public Const SQL_DBINFO_TABLE_PREFIX As String = "sys_dbinfo"
#End Region

#Region " Sql-Server "

    ''' <summary>
    ''' Yields 1 when the table exists and NULL otherwise. ExistsTable treats only NULL or DBNull as
    ''' a missing table.
    ''' </summary>
    Public Const SqlExistsTable As String = "IF EXISTS(SELECT table_name 
								  FROM Information_Schema.Tables 
								  WHERE table_name = 'ixtelix_sys_dbinfo' 
								  AND table_type = 'BASE TABLE')
	SELECT 1 
	ELSE
	SELECT Null"


    ''' <summary>
    '''     Legt den Systeminformationstabelle 'ixtelix_sys_dbinfo' an.
    ''' </summary>
    ''' <remarks>
    '''     Ixtelix.Data.DataTypes.SysDBInfoRegistry Version 9.0.0.0
    ''' </remarks>
    Public Const CreateSysDBInfoTable As String = "
CREATE TABLE dbo.ixtelix_sys_dbinfo(
	ixtelix_sys_dbinfo_ID BIGINT NOT NULL IDENTITY(1,1) ,
	App_ID NVARCHAR(20) NOT NULL,
	App_Info NVARCHAR(500) NOT NULL,
	App_Date DATETIME NOT NULL,
    CONSTRAINT PK_ixtelix_sys_dbinfo PRIMARY KEY (ixtelix_sys_dbinfo_ID)
)
GO
CREATE UNIQUE INDEX ixtelix_sys_dbinfo_App_ID ON dbo.ixtelix_sys_dbinfo (ixtelix_sys_dbinfo_ID ASC)
GO
CREATE UNIQUE INDEX UK_ixtelix_sys_dbinfo_App_ID ON dbo.ixtelix_sys_dbinfo (app_id ASC)
GO
"
#End Region

#Region " UltraLite 8 "
    ''' <summary>
    '''     Testet ob die Systeminformationstabelle 'ixtelix_sys_dbinfo' existiert.
    ''' </summary>
    ''' <remarks>
    '''     Ixtelix.Data.DataTypes.SysDBInfoRegistry Version 9.0.0.0
    ''' </remarks>
    Public Const AnyExistsTable As String = "
SELECT count(t.table_name) FROM sys.systable t 
	WHERE t.table_type = 'BASE'
	AND t.table_name = 'ixtelix_sys_dbinfo';
"

    ''' <summary>
    '''     Legt den Systeminformationstabelle 'ixtelix_sys_dbinfo' an.
    ''' </summary>
    ''' <remarks>
    '''     Ixtelix.Data.DataTypes.SysDBInfoRegistry Version 9.0.0.0
    ''' </remarks>
    Public Const AnyCreateSysDBInfoTable As String = "
CREATE TABLE ixtelix_sys_dbinfo(
	ixtelix_sys_dbinfo_ID integer NOT NULL  DEFAULT AUTOINCREMENT ,
	App_ID nvarchar(20) NOT NULL,
	App_Info nvarchar(500) NOT NULL,
	App_Date DATETIME NOT NULL,
    PRIMARY KEY 	(ixtelix_sys_dbinfo_ID)
) ;
"
#End Region

#Region " Gemeinsam "
    ''' <summary>
    ''' Test ob eine bestimmte Anwendung in der Datenbank eingetragen ist
    ''' </summary>
    Public Const DataExists As String = "SELECT COUNT(*) FROM ixtelix_sys_dbinfo WHERE App_ID = '{0}'"

    ''' <summary>
    ''' Auslesen der Daten eine Anwendung.
    ''' </summary>
    Public Const DataRead As String = "SELECT App_Info, App_Date FROM ixtelix_sys_dbinfo WHERE App_ID = '{0}'"

    ''' <summary>
    ''' Erstellen der Daten einer Anwendung.
    ''' </summary>
    Public Const DataCreate As String = "INSERT INTO ixtelix_sys_dbinfo (App_ID, App_Info, App_Date) VALUES ('{0}', '{1}', '{2}')"

    ''' <summary>
    ''' Updaten der Daten einer Anwendung.
    ''' </summary>
    Public Const DataUpdate As String = "UPDATE ixtelix_sys_dbinfo SET App_Info = '{1}', App_Date = '{2}' WHERE App_ID = '{0}'"

#End Region
End Module
