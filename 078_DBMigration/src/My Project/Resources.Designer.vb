Namespace My.Resources

    ''' <summary>
    ''' Die Meldungstexte des Programms (Resources.resx).
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("DBMigration.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        ''' <summary>Fehlermeldung mit dem Pfad der Log-Datei ({0}).</summary>
        Friend ReadOnly Property MsgDBMigError() As String
            Get
                Return ResourceManager.GetString("MsgDBMigError", Culture)
            End Get
        End Property

        ''' <summary>Titel der Meldungen mit Produkt und Datenbanksystem ({0}).</summary>
        Friend ReadOnly Property MsgDBMigTitle() As String
            Get
                Return ResourceManager.GetString("MsgDBMigTitle", Culture)
            End Get
        End Property

        ''' <summary>Rückfrage vor der Migration: alte ({0}) und neue Version ({1}), Datenbank ({2}), Server oder Datei ({3}).</summary>
        Friend ReadOnly Property MsgDBMigRequired() As String
            Get
                Return ResourceManager.GetString("MsgDBMigRequired", Culture)
            End Get
        End Property

        ''' <summary>Meldung, dass die Datenbank ({1}) neuer als das Schema ({0}) ist.</summary>
        Friend ReadOnly Property MsgDBMigDBisNewer() As String
            Get
                Return ResourceManager.GetString("MsgDBMigDBisNewer", Culture)
            End Get
        End Property

    End Module

End Namespace
