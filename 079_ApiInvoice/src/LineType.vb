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

    ''' <summary>
    ''' Names of an article line (stored as 2): the line with the article search (068), a new
    ''' document's first line (068) and a container's related part (048).
    ''' </summary>
    ArticleSearch = Article
    Position = Article
    RelatedPart = Article

    ''' <summary>
    ''' Manueller Artikel (048).
    ''' </summary>
    Manual = ArticleManual

    ''' <summary>
    ''' Leerzeile (048): a text line without text.
    ''' </summary>
    Empty = Text

End Enum
