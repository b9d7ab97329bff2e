Option Strict On
Option Explicit On
Option Infer Off


Partial Public Class CheckDBShema
    Inherits System.Activities.Activity
    Implements System.ComponentModel.ISupportInitialize, System.Activities.XamlIntegration.ICompiledExpressionRoot
    
    Partial Private Class CheckDBShema_TypedDataContext2_ForReadOnly
        Inherits CheckDBShema.CheckDBShema_TypedDataContext1_ForReadOnly
        
        Private Shared expectedLocationsCount As Integer
        
        Public Overloads Function ValueType___Expr6Get() As Boolean
            Me.GetValueTypeValues
            Return [__Expr6Get]
        End Function
        
        Friend Function [__Expr7GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Ixtelix.Entity.DBShema.DBVersion))
            ___tmpLambda = Function() OldVersion
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr7Get]() As Ixtelix.Entity.DBShema.DBVersion
            Return Me.OldVersion
        End Function
        
        Public Overloads Function ValueType___Expr7Get() As Ixtelix.Entity.DBShema.DBVersion
            Me.GetValueTypeValues
            Return [__Expr7Get]
        End Function
        
        Friend Function [__Expr9GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Ixtelix.Entity.DBShema.DBVersion))
            ___tmpLambda = Function() OldVersion.View
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr9Get]() As Ixtelix.Entity.DBShema.DBVersion
            Return Me.OldVersion.View
        End Function
        
        Public Overloads Function ValueType___Expr9Get() As Ixtelix.Entity.DBShema.DBVersion
            Me.GetValueTypeValues
            Return [__Expr9Get]
        End Function
        
        Friend Function [__Expr11GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of System.Collections.Generic.IEnumerable(Of Ixtelix.Entity.DBShema.Table)))
            ___tmpLambda = Function() newVer.Tables
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr11Get]() As System.Collections.Generic.IEnumerable(Of Ixtelix.Entity.DBShema.Table)
            Return Me.newVer.Tables
        End Function
        
        Public Overloads Function ValueType___Expr11Get() As System.Collections.Generic.IEnumerable(Of Ixtelix.Entity.DBShema.Table)
            Me.GetValueTypeValues
            Return [__Expr11Get]
        End Function
        
        Public Shadows Shared Function Validate(ByVal locationReferences As System.Collections.Generic.IList(Of System.Activities.LocationReference), ByVal validateLocationCount As Boolean, ByVal offset As Integer) As Boolean
            If (validateLocationCount AndAlso (locationReferences.Count < 11)) Then
                Return false
            End If
            If validateLocationCount Then
                offset = (locationReferences.Count - 11)
            End If
            CheckDBShema.CheckDBShema_TypedDataContext2_ForReadOnly.expectedLocationsCount = 11
            If ((locationReferences((offset + 9)).Name <> "newVer")  _
                        OrElse (locationReferences((offset + 9)).Type IsNot GetType(Ixtelix.Entity.DBShema.DBVersion))) Then
                Return false
            End If
            If ((locationReferences((offset + 10)).Name <> "oldVer")  _
                        OrElse (locationReferences((offset + 10)).Type IsNot GetType(Ixtelix.Entity.DBShema.DBVersion))) Then
                Return false
            End If
            Return CheckDBShema.CheckDBShema_TypedDataContext1_ForReadOnly.Validate(locationReferences, false, offset)
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Activities", "4.0.0.0"),  _
     System.ComponentModel.BrowsableAttribute(false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private Class CheckDBShema_TypedDataContext3
        Inherits CheckDBShema.CheckDBShema_TypedDataContext2
        
        Private locationsOffset As Integer
        
        Private Shared expectedLocationsCount As Integer
        
        Public Sub New(ByVal locations As System.Collections.Generic.IList(Of System.Activities.LocationReference), ByVal activityContext As System.Activities.ActivityContext, ByVal computelocationsOffset As Boolean)
            MyBase.New(locations, activityContext, false)
            If computelocationsOffset Then
                Me.SetLocationsOffset((locations.Count - CheckDBShema.CheckDBShema_TypedDataContext3.expectedLocationsCount))
            End If
        End Sub
        
        Public Sub New(ByVal locations As System.Collections.Generic.IList(Of System.Activities.Location), ByVal computelocationsOffset As Boolean)
            MyBase.New(locations, false)
            If computelocationsOffset Then
                Me.SetLocationsOffset((locations.Count - CheckDBShema.CheckDBShema_TypedDataContext3.expectedLocationsCount))
            End If
        End Sub
        
        Public Sub New(ByVal locationReferences As System.Collections.Generic.IList(Of System.Activities.LocationReference))
            MyBase.New(locationReferences)
        End Sub
        
        Protected Property newTbl As Ixtelix.Entity.DBShema.Table
            Get
                Return CType(MyBase.GetVariableValue((11 + Me.locationsOffset)),Ixtelix.Entity.DBShema.Table)
            End Get
            Set
                MyBase.SetVariableValue((11 + Me.locationsOffset), value)
            End Set
        End Property
        
        Friend Shared Overloads Function GetCompiledDataContextCacheHelper(ByVal dataContextActivities As Object, ByVal activityContext As System.Activities.ActivityContext, ByVal compiledRoot As System.Activities.Activity, ByVal forImplementation As Boolean, ByVal compiledDataContextCount As Integer) As System.Activities.XamlIntegration.CompiledDataContext()
            Return System.Activities.XamlIntegration.CompiledDataContext.GetCompiledDataContextCache(dataContextActivities, activityContext, compiledRoot, forImplementation, compiledDataContextCount)
        End Function
        
        Public Overridable Overloads Sub SetLocationsOffset(ByVal locationsOffsetValue As Integer)
            Me.locationsOffset = locationsOffsetValue
            MyBase.SetLocationsOffset(Me.locationsOffset)
        End Sub
        
        Public Shadows Shared Function Validate(ByVal locationReferences As System.Collections.Generic.IList(Of System.Activities.LocationReference), ByVal validateLocationCount As Boolean, ByVal offset As Integer) As Boolean
            If (validateLocationCount AndAlso (locationReferences.Count < 12)) Then
                Return false
            End If
            If validateLocationCount Then
                offset = (locationReferences.Count - 12)
            End If
            CheckDBShema.CheckDBShema_TypedDataContext3.expectedLocationsCount = 12
            If ((locationReferences((offset + 11)).Name <> "newTbl")  _
                        OrElse (locationReferences((offset + 11)).Type IsNot GetType(Ixtelix.Entity.DBShema.Table))) Then
                Return false
            End If
            Return CheckDBShema.CheckDBShema_TypedDataContext2.Validate(locationReferences, false, offset)
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Activities", "4.0.0.0"),  _
     System.ComponentModel.BrowsableAttribute(false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private Class CheckDBShema_TypedDataContext3_ForReadOnly
        Inherits CheckDBShema.CheckDBShema_TypedDataContext2_ForReadOnly
        
        Private locationsOffset As Integer
        
        Private Shared expectedLocationsCount As Integer
        
        Public Sub New(ByVal locations As System.Collections.Generic.IList(Of System.Activities.LocationReference), ByVal activityContext As System.Activities.ActivityContext, ByVal computelocationsOffset As Boolean)
            MyBase.New(locations, activityContext, false)
            If computelocationsOffset Then
                Me.SetLocationsOffset((locations.Count - CheckDBShema.CheckDBShema_TypedDataContext3_ForReadOnly.expectedLocationsCount))
            End If
        End Sub
        
        Public Sub New(ByVal locations As System.Collections.Generic.IList(Of System.Activities.Location), ByVal computelocationsOffset As Boolean)
            MyBase.New(locations, false)
            If computelocationsOffset Then
                Me.SetLocationsOffset((locations.Count - CheckDBShema.CheckDBShema_TypedDataContext3_ForReadOnly.expectedLocationsCount))
            End If
        End Sub
        
        Public Sub New(ByVal locationReferences As System.Collections.Generic.IList(Of System.Activities.LocationReference))
            MyBase.New(locationReferences)
        End Sub
        
        Protected ReadOnly Property newTbl() As Ixtelix.Entity.DBShema.Table
            Get
                Return CType(MyBase.GetVariableValue((11 + Me.locationsOffset)),Ixtelix.Entity.DBShema.Table)
            End Get
        End Property
        
        Friend Shared Overloads Function GetCompiledDataContextCacheHelper(ByVal dataContextActivities As Object, ByVal activityContext As System.Activities.ActivityContext, ByVal compiledRoot As System.Activities.Activity, ByVal forImplementation As Boolean, ByVal compiledDataContextCount As Integer) As System.Activities.XamlIntegration.CompiledDataContext()
            Return System.Activities.XamlIntegration.CompiledDataContext.GetCompiledDataContextCache(dataContextActivities, activityContext, compiledRoot, forImplementation, compiledDataContextCount)
        End Function
        
        Public Overridable Overloads Sub SetLocationsOffset(ByVal locationsOffsetValue As Integer)
            Me.locationsOffset = locationsOffsetValue
            MyBase.SetLocationsOffset(Me.locationsOffset)
        End Sub
        
        Public Shadows Shared Function Validate(ByVal locationReferences As System.Collections.Generic.IList(Of System.Activities.LocationReference), ByVal validateLocationCount As Boolean, ByVal offset As Integer) As Boolean
            If (validateLocationCount AndAlso (locationReferences.Count < 12)) Then
                Return false
            End If
            If validateLocationCount Then
                offset = (locationReferences.Count - 12)
            End If
            CheckDBShema.CheckDBShema_TypedDataContext3_ForReadOnly.expectedLocationsCount = 12
            If ((locationReferences((offset + 11)).Name <> "newTbl")  _
                        OrElse (locationReferences((offset + 11)).Type IsNot GetType(Ixtelix.Entity.DBShema.Table))) Then
                Return false
            End If
            Return CheckDBShema.CheckDBShema_TypedDataContext2_ForReadOnly.Validate(locationReferences, false, offset)
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Activities", "4.0.0.0"),  _
     System.ComponentModel.BrowsableAttribute(false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Private Class CheckDBShema_TypedDataContext4
        Inherits CheckDBShema.CheckDBShema_TypedDataContext3
        
        Private locationsOffset As Integer
        
        Private Shared expectedLocationsCount As Integer
        
        Protected hasDiff As Boolean
        
        Public Sub New(ByVal locations As System.Collections.Generic.IList(Of System.Activities.LocationReference), ByVal activityContext As System.Activities.ActivityContext, ByVal computelocationsOffset As Boolean)
            MyBase.New(locations, activityContext, false)
            If computelocationsOffset Then
                Me.SetLocationsOffset((locations.Count - CheckDBShema.CheckDBShema_TypedDataContext4.expectedLocationsCount))
            End If
        End Sub
        
        Public Sub New(ByVal locations As System.Collections.Generic.IList(Of System.Activities.Location), ByVal computelocationsOffset As Boolean)
            MyBase.New(locations, false)
            If computelocationsOffset Then
                Me.SetLocationsOffset((locations.Count - CheckDBShema.CheckDBShema_TypedDataContext4.expectedLocationsCount))
            End If
        End Sub
        
        Public Sub New(ByVal locationReferences As System.Collections.Generic.IList(Of System.Activities.LocationReference))
            MyBase.New(locationReferences)
        End Sub
        
        Protected Property diffList As DBMigration.SqlScriptGenerator.ShemaDiffList
            Get
                Return CType(MyBase.GetVariableValue((12 + Me.locationsOffset)),DBMigration.SqlScriptGenerator.ShemaDiffList)
            End Get
            Set
                MyBase.SetVariableValue((12 + Me.locationsOffset), value)
            End Set
        End Property
        
        Protected Property oldTbl As Ixtelix.Entity.DBShema.Table
            Get
                Return CType(MyBase.GetVariableValue((14 + Me.locationsOffset)),Ixtelix.Entity.DBShema.Table)
            End Get
            Set
                MyBase.SetVariableValue((14 + Me.locationsOffset), value)
            End Set
        End Property
        
        Friend Shared Overloads Function GetCompiledDataContextCacheHelper(ByVal dataContextActivities As Object, ByVal activityContext As System.Activities.ActivityContext, ByVal compiledRoot As System.Activities.Activity, ByVal forImplementation As Boolean, ByVal compiledDataContextCount As Integer) As System.Activities.XamlIntegration.CompiledDataContext()
            Return System.Activities.XamlIntegration.CompiledDataContext.GetCompiledDataContextCache(dataContextActivities, activityContext, compiledRoot, forImplementation, compiledDataContextCount)
        End Function
        
        Public Overridable Overloads Sub SetLocationsOffset(ByVal locationsOffsetValue As Integer)
            Me.locationsOffset = locationsOffsetValue
            MyBase.SetLocationsOffset(Me.locationsOffset)
        End Sub
        
        Friend Function [__Expr14GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Ixtelix.Entity.DBShema.Table))
            ___tmpLambda = Function() oldTbl
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr14Get]() As Ixtelix.Entity.DBShema.Table
            Return Me.oldTbl
        End Function
        
        Public Overloads Function ValueType___Expr14Get() As Ixtelix.Entity.DBShema.Table
            Me.GetValueTypeValues
            Return [__Expr14Get]
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Sub [__Expr14Set](ByVal value As Ixtelix.Entity.DBShema.Table)
            Me.oldTbl = value
        End Sub
        
        Public Overloads Sub ValueType___Expr14Set(ByVal value As Ixtelix.Entity.DBShema.Table)
            Me.GetValueTypeValues
            [__Expr14Set](value)
            Me.SetValueTypeValues
        End Sub
        
        Friend Function [__Expr17GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Ixtelix.Entity.DBShema.Table))
            ___tmpLambda = Function() oldTbl
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr17Get]() As Ixtelix.Entity.DBShema.Table
            Return Me.oldTbl
        End Function
        
        Public Overloads Function ValueType___Expr17Get() As Ixtelix.Entity.DBShema.Table
            Me.GetValueTypeValues
            Return [__Expr17Get]
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Sub [__Expr17Set](ByVal value As Ixtelix.Entity.DBShema.Table)
            Me.oldTbl = value
        End Sub
        
        Public Overloads Sub ValueType___Expr17Set(ByVal value As Ixtelix.Entity.DBShema.Table)
            Me.GetValueTypeValues
            [__Expr17Set](value)
            Me.SetValueTypeValues
        End Sub
        
        Friend Function [__Expr19GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of DBMigration.SqlScriptGenerator.ShemaDiffList))
            ___tmpLambda = Function() diffList
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr19Get]() As DBMigration.SqlScriptGenerator.ShemaDiffList
            Return Me.diffList
        End Function
        
        Public Overloads Function ValueType___Expr19Get() As DBMigration.SqlScriptGenerator.ShemaDiffList
            Me.GetValueTypeValues
            Return [__Expr19Get]
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Sub [__Expr19Set](ByVal value As DBMigration.SqlScriptGenerator.ShemaDiffList)
            Me.diffList = value
        End Sub
        
        Public Overloads Sub ValueType___Expr19Set(ByVal value As DBMigration.SqlScriptGenerator.ShemaDiffList)
            Me.GetValueTypeValues
            [__Expr19Set](value)
            Me.SetValueTypeValues
        End Sub
        
        Friend Function [__Expr22GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Boolean))
            ___tmpLambda = Function() hasDiff
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr22Get]() As Boolean
            Return Me.hasDiff
        End Function
        
        Public Overloads Function ValueType___Expr22Get() As Boolean
            Me.GetValueTypeValues
            Return [__Expr22Get]
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Sub [__Expr22Set](ByVal value As Boolean)
            Me.hasDiff = value
        End Sub
        
        Public Overloads Sub ValueType___Expr22Set(ByVal value As Boolean)
            Me.GetValueTypeValues
            [__Expr22Set](value)
            Me.SetValueTypeValues
        End Sub
        
        Friend Function [__Expr24GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Boolean))
            ___tmpLambda = Function() TableStructureChanged
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr24Get]() As Boolean
            Return Me.TableStructureChanged
        End Function
        
        Public Overloads Function ValueType___Expr24Get() As Boolean
            Me.GetValueTypeValues
            Return [__Expr24Get]
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Sub [__Expr24Set](ByVal value As Boolean)
            Me.TableStructureChanged = value
        End Sub
        
        Public Overloads Sub ValueType___Expr24Set(ByVal value As Boolean)
            Me.GetValueTypeValues
            [__Expr24Set](value)
            Me.SetValueTypeValues
        End Sub
        
        Friend Function [__Expr26GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of DBMigration.SqlScriptGenerator.DiffInfo))
            ___tmpLambda = Function() PrimaryKeyStatus
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr26Get]() As DBMigration.SqlScriptGenerator.DiffInfo
            Return Me.PrimaryKeyStatus
        End Function
        
        Public Overloads Function ValueType___Expr26Get() As DBMigration.SqlScriptGenerator.DiffInfo
            Me.GetValueTypeValues
            Return [__Expr26Get]
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Sub [__Expr26Set](ByVal value As DBMigration.SqlScriptGenerator.DiffInfo)
            Me.PrimaryKeyStatus = value
        End Sub
        
        Public Overloads Sub ValueType___Expr26Set(ByVal value As DBMigration.SqlScriptGenerator.DiffInfo)
            Me.GetValueTypeValues
            [__Expr26Set](value)
            Me.SetValueTypeValues
        End Sub
        
        Friend Function [__Expr28GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of DBMigration.SqlScriptGenerator.DiffInfo))
            ___tmpLambda = Function() UniqueKeyStatus
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr28Get]() As DBMigration.SqlScriptGenerator.DiffInfo
            Return Me.UniqueKeyStatus
        End Function
        
        Public Overloads Function ValueType___Expr28Get() As DBMigration.SqlScriptGenerator.DiffInfo
            Me.GetValueTypeValues
            Return [__Expr28Get]
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Sub [__Expr28Set](ByVal value As DBMigration.SqlScriptGenerator.DiffInfo)
            Me.UniqueKeyStatus = value
        End Sub
        
        Public Overloads Sub ValueType___Expr28Set(ByVal value As DBMigration.SqlScriptGenerator.DiffInfo)
            Me.GetValueTypeValues
            [__Expr28Set](value)
            Me.SetValueTypeValues
        End Sub
        
        Protected Overrides Sub GetValueTypeValues()
            Me.hasDiff = CType(MyBase.GetVariableValue((13 + Me.locationsOffset)),Boolean)
            MyBase.GetValueTypeValues
        End Sub
        
        Protected Overrides Sub SetValueTypeValues()
            MyBase.SetVariableValue((13 + Me.locationsOffset), Me.hasDiff)
            MyBase.SetValueTypeValues
        End Sub
        
        Public Shadows Shared Function Validate(ByVal locationReferences As System.Collections.Generic.IList(Of System.Activities.LocationReference), ByVal validateLocationCount As Boolean, ByVal offset As Integer) As Boolean
            If (validateLocationCount AndAlso (locationReferences.Count < 15)) Then
                Return false
            End If
            If validateLocationCount Then
                offset = (locationReferences.Count - 15)
            End If
            CheckDBShema.CheckDBShema_TypedDataContext4.expectedLocationsCount = 15
            If ((locationReferences((offset + 12)).Name <> "diffList")  _
                        OrElse (locationReferences((offset + 12)).Type IsNot GetType(DBMigration.SqlScriptGenerator.ShemaDiffList))) Then
                Return false
            End If
            If ((locationReferences((offset + 14)).Name <> "oldTbl")  _
                        OrElse (locationReferences((offset + 14)).Type IsNot GetType(Ixtelix.Entity.DBShema.Table))) Then
                Return false
            End If
            If ((locationReferences((offset + 13)).Name <> "hasDiff")  _
                        OrElse (locationReferences((offset + 13)).Type IsNot GetType(Boolean))) Then
                Return false
            End If
            Return CheckDBShema.CheckDBShema_TypedDataContext3.Validate(locationReferences, false, offset)
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Activities", "4.0.0.0"),  _
     System.ComponentModel.BrowsableAttribute(false),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Partial Private Class CheckDBShema_TypedDataContext4_ForReadOnly
        Inherits CheckDBShema.CheckDBShema_TypedDataContext3_ForReadOnly
        
        Private locationsOffset As Integer
        
        Private Shared expectedLocationsCount As Integer
        
        Protected hasDiff As Boolean
        
        Public Sub New(ByVal locations As System.Collections.Generic.IList(Of System.Activities.LocationReference), ByVal activityContext As System.Activities.ActivityContext, ByVal computelocationsOffset As Boolean)
            MyBase.New(locations, activityContext, false)
            If computelocationsOffset Then
                Me.SetLocationsOffset((locations.Count - CheckDBShema.CheckDBShema_TypedDataContext4_ForReadOnly.expectedLocationsCount))
            End If
        End Sub
        
        Public Sub New(ByVal locations As System.Collections.Generic.IList(Of System.Activities.Location), ByVal computelocationsOffset As Boolean)
            MyBase.New(locations, false)
            If computelocationsOffset Then
                Me.SetLocationsOffset((locations.Count - CheckDBShema.CheckDBShema_TypedDataContext4_ForReadOnly.expectedLocationsCount))
            End If
        End Sub
        
        Public Sub New(ByVal locationReferences As System.Collections.Generic.IList(Of System.Activities.LocationReference))
            MyBase.New(locationReferences)
        End Sub
        
        Protected ReadOnly Property diffList() As DBMigration.SqlScriptGenerator.ShemaDiffList
            Get
                Return CType(MyBase.GetVariableValue((12 + Me.locationsOffset)),DBMigration.SqlScriptGenerator.ShemaDiffList)
            End Get
        End Property
        
        Protected ReadOnly Property oldTbl() As Ixtelix.Entity.DBShema.Table
            Get
                Return CType(MyBase.GetVariableValue((14 + Me.locationsOffset)),Ixtelix.Entity.DBShema.Table)
            End Get
        End Property
        
        Friend Shared Overloads Function GetCompiledDataContextCacheHelper(ByVal dataContextActivities As Object, ByVal activityContext As System.Activities.ActivityContext, ByVal compiledRoot As System.Activities.Activity, ByVal forImplementation As Boolean, ByVal compiledDataContextCount As Integer) As System.Activities.XamlIntegration.CompiledDataContext()
            Return System.Activities.XamlIntegration.CompiledDataContext.GetCompiledDataContextCache(dataContextActivities, activityContext, compiledRoot, forImplementation, compiledDataContextCount)
        End Function
        
        Public Overridable Overloads Sub SetLocationsOffset(ByVal locationsOffsetValue As Integer)
            Me.locationsOffset = locationsOffsetValue
            MyBase.SetLocationsOffset(Me.locationsOffset)
        End Sub
        
        Friend Function [__Expr12GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Boolean))
            ___tmpLambda = Function() oldVer IsNot Nothing
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr12Get]() As Boolean
            Return (Me.oldVer IsNot Nothing)
        End Function
        
        Public Overloads Function ValueType___Expr12Get() As Boolean
            Me.GetValueTypeValues
            Return [__Expr12Get]
        End Function
        
        Friend Function [__Expr13GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Ixtelix.Entity.DBShema.Table))
            ___tmpLambda = Function() oldVer.Tables.ItemById(newTbl.Id)
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr13Get]() As Ixtelix.Entity.DBShema.Table
            Return Me.oldVer.Tables.ItemById(Me.newTbl.Id)
        End Function
        
        Public Overloads Function ValueType___Expr13Get() As Ixtelix.Entity.DBShema.Table
            Me.GetValueTypeValues
            Return [__Expr13Get]
        End Function
        
        Friend Function [__Expr15GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Boolean))
            ___tmpLambda = Function() oldTbl IsNot Nothing
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr15Get]() As Boolean
            Return (Me.oldTbl IsNot Nothing)
        End Function
        
        Public Overloads Function ValueType___Expr15Get() As Boolean
            Me.GetValueTypeValues
            Return [__Expr15Get]
        End Function
        
        Friend Function [__Expr16GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Ixtelix.Entity.DBShema.Table))
            ___tmpLambda = Function() newTbl
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr16Get]() As Ixtelix.Entity.DBShema.Table
            Return Me.newTbl
        End Function
        
        Public Overloads Function ValueType___Expr16Get() As Ixtelix.Entity.DBShema.Table
            Me.GetValueTypeValues
            Return [__Expr16Get]
        End Function
        
        Friend Function [__Expr18GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Ixtelix.Entity.DBShema.Table))
            ___tmpLambda = Function() newTbl
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr18Get]() As Ixtelix.Entity.DBShema.Table
            Return Me.newTbl
        End Function
        
        Public Overloads Function ValueType___Expr18Get() As Ixtelix.Entity.DBShema.Table
            Me.GetValueTypeValues
            Return [__Expr18Get]
        End Function
        
        Friend Function [__Expr20GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Ixtelix.Data.Info.DatabaseInfo))
            ___tmpLambda = Function() Params.DBInfo
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr20Get]() As Ixtelix.Data.Info.DatabaseInfo
            Return Me.Params.DBInfo
        End Function
        
        Public Overloads Function ValueType___Expr20Get() As Ixtelix.Data.Info.DatabaseInfo
            Me.GetValueTypeValues
            Return [__Expr20Get]
        End Function
        
        Friend Function [__Expr21GetTree]() As System.Linq.Expressions.Expression
            Dim ___tmpLambda As System.Linq.Expressions.Expression(Of System.Func(Of Ixtelix.Entity.DBShema.Table))
            ___tmpLambda = Function() oldTbl
            Return RewriteExpressionTree(___tmpLambda)
        End Function
        
        <System.Diagnostics.DebuggerHidden()>  _
        Public Function [__Expr21Get]() As Ixtelix.Entity.DBShema.Table
            Return Me.oldTbl
        End Function
    End Class
    
End Class
