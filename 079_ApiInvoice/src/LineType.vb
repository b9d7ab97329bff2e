''' <summary>
''' Positionsarten.
''' </summary>
Public Enum LineType

    ''' <summary>
    ''' Unbekannt.
    ''' </summary>
    None = 0

    ''' <summary>
    ''' Text.
    ''' </summary>
    Text

    ''' <summary>
    ''' Artikel.
    ''' </summary>
    Article

    ''' <summary>
    ''' Artikel manuell bearbeitet.
    ''' </summary>
    ArticleManual

    ''' <summary>
    ''' Summenzeile.
    ''' </summary>
    Total

    ''' <summary>
    ''' Überschrift.
    ''' </summary>
    Title

    ''' <summary>
    ''' Seitenumbruch.
    ''' </summary>
    PageBreak

    ''' <summary>
    ''' Objekt vorleistungen
    ''' </summary>
    ObjectItem

End Enum
