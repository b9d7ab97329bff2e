''' <summary>
''' Schnittstelle für einen Dokumentenkopf.
''' </summary>
Public Interface IDocHdr

    ''' <summary>
    ''' Der Schlüssel des Dokumentes.
    ''' </summary>
    ReadOnly Property Key As Guid

    ''' <summary>
    ''' Die Dokumentenart.
    ''' </summary>
    ReadOnly Property DocType As DocType

End Interface
