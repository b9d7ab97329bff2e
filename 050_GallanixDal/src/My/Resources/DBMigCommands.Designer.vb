Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module DBMigCommands
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Gallanix.Dal.DBMigCommands", GetType(DBMigCommands).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die 
        '''select 
        '''	[distinct].KeyGUID 
        '''	from (
        '''		  select 
        '''				distinct1.KeyGUID 
        '''				,LastModified 
        '''		  from [dbo].[View_SysParamData] as distinct1
        '''		  inner join (
        '''				select 
        '''				distinct KeyGUID 
        '''				,max(LastModified) as lm
        '''				from [dbo].[View_SysParamData]
        '''				where KeyGUID in (select KeyGUID from [dbo].[View_SysParams] where Name = 'DBVersion') and ValueType=4
        '''				group by KeyGUID
        '''		  ) as distinct2 on distinct1.KeyGUID = distinct2.KeyGUID and distinct1.LastModified = distinct2.lm
        '''		  where KeyGUID in (select KeyGUID from [dbo].[View_SysParams] where Nam [Weitere Informationen finden Sie unter mystring].
        '''</summary>
        Friend ReadOnly Property SysParamDataCreateValue() As String
            Get
                Return ResourceManager.GetString("SysParamDataCreateValue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die 
        '''select 
        '''	[distinct].KeyGUID 
        '''	from (
        '''		  select 
        '''				distinct1.KeyGUID 
        '''				,LastModified 
        '''		  from [dbo].[View_SysParamData] as distinct1
        '''		  inner join (
        '''				select 
        '''				distinct KeyGUID 
        '''				,max(LastModified) as lm
        '''				from [dbo].[View_SysParamData]
        '''				where KeyGUID in (select KeyGUID from [dbo].[View_SysParams] where Name = 'DBVersion') and ValueType = 4
        '''				group by KeyGUID
        '''		  ) as distinct2 on distinct1.KeyGUID = distinct2.KeyGUID and distinct1.LastModified = distinct2.lm
        '''		  where KeyGUID in (select KeyGUID from [dbo].[View_SysParams] where Na [Weitere Informationen finden Sie unter mystring].
        '''</summary>
        Friend ReadOnly Property SysParamDataGetValue() As String
            Get
                Return ResourceManager.GetString("SysParamDataGetValue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die 
        '''update	[dbo].[View_SysParamData] 
        '''	set Value = '{0}'
        '''	where KeyGUID in (
        '''	select [distinct].KeyGUID from (
        '''	select distinct1.KeyGUID ,LastModified from [dbo].[View_SysParamData] as distinct1
        '''	inner join (
        '''	select distinct KeyGUID ,max(LastModified) as lm
        '''	from [dbo].[View_SysParamData]
        '''	where KeyGUID in (select KeyGUID from [dbo].[View_SysParams] where Name = 'DBVersion') and ValueType = 4
        '''	group by KeyGUID
        '''	) as distinct2 on distinct1.KeyGUID = distinct2.KeyGUID and distinct1.LastModified = distinct2.lm
        '''	where KeyGUID in (select KeyGUID from [dbo].[View_SysParams] where Name = 'DBVersion')) as [di [Weitere Informationen finden Sie unter mystring].
        '''</summary>
        Friend ReadOnly Property SysParamDataUpdateValue() As String
            Get
                Return ResourceManager.GetString("SysParamDataUpdateValue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die 
        '''select KeyGUID from [dbo].[View_SysParams]
        '''	where Name = 'DBVersion' and ValueType = 4
        '''</summary>
        Friend ReadOnly Property SysParamGetKey() As String
            Get
                Return ResourceManager.GetString("SysParamGetKey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die 
        '''select [DefaultValue] from [dbo].[View_SysParams]
        '''where KeyGUID in (
        '''	select KeyGUID from [dbo].[View_SysParams]
        '''	where Name = 'DBVersion' and ValueType = 4)
        '''</summary>
        Friend ReadOnly Property SysParamGetDefVal() As String
            Get
                Return ResourceManager.GetString("SysParamGetDefVal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die 
        '''INSERT INTO [dbo].[View_SysParams] 
        '''    ([NAME]
        '''    ,[FIXED]
        '''    ,[Hideable]
        '''    ,[Category]
        '''    ,[Description]
        '''    ,[DefaultValue]
        '''    ,[ValueType])
        '''VALUES (
        '''     'DBVersion'
        '''    ,0
        '''    ,1
        '''    ,'System'
        '''    ,''
        '''    ,'0'
        '''    ,4)
        '''</summary>
        Friend ReadOnly Property SysParamCreateDefVal() As String
            Get
                Return ResourceManager.GetString("SysParamCreateDefVal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die 
        '''update [dbo].[View_SysParams]
        '''	set [DefaultValue] = '{0}' 
        '''	where Name = 'DBVersion' and ValueType = 4
        '''</summary>
        Friend ReadOnly Property SysParamUpdateDefVal() As String
            Get
                Return ResourceManager.GetString("SysParamUpdateDefVal", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
