Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Linq
Imports System.Windows.Controls
Imports Microsoft.VisualBasic

''' <summary>
''' Classe di funzionalità per la DataGrid
''' </summary>
Friend Module DgHelper

#Region "CONSTANTS"

    Friend Const DgvEmpty As String = "Empty"
    Friend Const DgvPrefix As String = "dgv"
    Friend Const DgvDefName As String = DgvPrefix & DgvEmpty 'dgvEmpty

#End Region


#Region "FUNCTIONS"

    ''' <summary>
    ''' Restituisce il nome interno della grigla (es: dgvCars)
    ''' </summary>
    ''' <param name="dg">Un'istanza di .NET DataGrid</param>
    ''' <param name="dgNameHasPriority">Se il nome proprio della griglia
    ''' ha priorità rispetto a quello dedotto dalla sua ItemsSource o no.
    ''' Questa variabile porta a valori diversi di ritorno  
    ''' quando il nome della dg non è nullo</param>
    ''' <param name="oldItemsSource">Viene usato quando si desidera ottenere il nome
    ''' relativo ad un vecchio Items Source</param>
    ''' <returns>Un valore <c>String</c></returns>
    Friend Function GetInternalName(dg As DataGrid,
                                     dgNameHasPriority As Boolean,
                                     Optional oldItemsSource As IEnumerable = Nothing) As String


        ' Callers must pass a grid; Nothing throws ArgumentException.
        If dg Is Nothing Then Throw New ArgumentException("dg")

        Dim dgName As String = dg.Name 'Nome della griglia
        Dim itSource As IEnumerable = If(oldItemsSource IsNot Nothing, oldItemsSource, dg.ItemsSource) 'recupera l'itemsource
        Dim defVal As String

        If String.IsNullOrWhiteSpace(dgName) Then
            defVal = DgvDefName
        Else
            ' The grid's name is reduced to letters and digits and prefixed when needed, e.g.
            ' "cars grid" becomes "dgvcarsgrid".
            defVal = CreateValidDgName(HelpFunc.CleanupString(dgName))

            'Se c'è stato un nome per la dg e abbiamo deciso che questo ha priorità, ritorniamo il nome
            'della dg così com'è.
            If dgNameHasPriority Then Return defVal
        End If

        'Se ItemsSource è vuoto, torniamo il nome della dg o quello di default.
        'A questi dobbiamo aggiungere il prefisso 'Dgv'
        If itSource Is Nothing Then Return defVal

        'Per calcolare il nome interno in base all'ItemsSource è evidente che
        'ItemsSource debba essere non vuoto
        Dim itsType As Type = itSource.GetType()

        'Se itemsSource è una collectionView la sostituiamo con la sua sourceCollection 
        'usabile più facilmente
        While TypeOf itSource Is ICollectionView
            ' Views can wrap other views, so the loop unwraps until it reaches a plain collection.
            itSource = DirectCast(itSource, ICollectionView).SourceCollection 'Otteniamo la sua SourceCollection
            itsType = itSource.GetType() 'prendiamo il tipo dell'oggetto sostituito
        End While

        'Verifichiamo se è un DataTable (implementa l'interfaccia IdataTableObject)
        If IsDataTableObject(itSource) Then
            ' A table object is named after its own type without pluralizing, e.g. CarsTable gives
            ' "dgvCarsTable". The check is made on the collection, not on its items.
            Return HelpFunc.CleanupString(DgvPrefix & itsType.Name)
        End If

        ' Count walks the whole sequence. Only the first element's type is used, e.g. a List(Of
        ' Car) gives "dgvCars".
        Dim elements = itSource.Cast(Of Object)()
        'Se abbiamo elementi, prendiamo il tipo dell'unico elemento contenuto
        'nella collezione (ogni elemento deve essere dello stesso tipo) e 
        'ne prendiamo la label (modificata ove abbia degli spazi o punteggiature)
        If elements.Count > 0 Then
            itsType = elements(0).GetType() 'prendiamo il tipo dell'oggetto sostituito
            Return HelpFunc.CleanupString(DgvPrefix & GetPluralName(itsType.Name))
        End If

        ' An empty collection falls back to the grid's own name or "dgvEmpty".
        Return defVal
    End Function


    ''' <summary>
    ''' Restituisce un valore String per l'assegnazione diretta a Dg.Name
    ''' </summary>
    ''' <param name="dgName"></param>
    Friend Function CreateValidDgName(dgName As String) As String
        If String.IsNullOrWhiteSpace(dgName) Then
            Return DgvDefName
        End If

        ' The "dg" test also covers "dgv", so names like "dgOrders" keep their prefix unchanged.
        If Not dgName.StartsWith(DgvPrefix, StringComparison.CurrentCultureIgnoreCase) AndAlso
            Not dgName.StartsWith("dg", StringComparison.CurrentCultureIgnoreCase) Then
            dgName = DgvPrefix & dgName
        End If

        Return dgName
    End Function


    ''' <summary>
    ''' Ottiene il nome plurale
    ''' </summary>
    ''' <param name="name">Il nome singolare</param>
    ''' <returns>
    ''' Es: Work --> works
    '''     Class --> classes
    '''     City --> cities
    ''' </returns>
    Private Function GetPluralName(name As String) As String

        If (String.IsNullOrWhiteSpace(name)) Then
            Return ""
        End If


        ' Names already ending in "es" are returned unchanged, e.g. "Boxes". Other names ending in
        ' "s" gain "es", as in "Bus" to "Buses".
        If name.EndsWith("s") AndAlso Not name.EndsWith("es") Then
            Return name & "es"
        ElseIf name.EndsWith("y") Then
            Return name.Substring(0, name.Length - 1) & "ies"
        ElseIf Not name.EndsWith("s") Then
            Return name & "s"
        End If

        Return name

    End Function

    ''' <summary>
    ''' Restituisce true se l'oggetto implementa l'interfaccia Ixtelix.Data.IDataTableObject
    ''' </summary>
    ''' <param name="value">L'oggetto da verificare</param>
    Private Function IsDataTableObject(value As Object) As Boolean
        If value Is Nothing Then Return False

        ' Matching by full interface name needs no reference to the assembly that defines the
        ' interface.
        Return value.GetType() _
            .GetInterfaces() _
            .Any(Function(interfaceType) interfaceType.FullName = "Ixtelix.Data.IDataTableObject")
    End Function


#End Region

End Module
