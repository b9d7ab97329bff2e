Imports Ixtelix.Data
Imports Api.TechnicalData
Imports System.Drawing.Printing
Imports System.Windows.Forms



Module ProtocolExtensions
  ''' <summary>
  ''' Druckt das angegebene Protocol 
  ''' </summary>
  ''' <param name="protocol">Das Protokoll, das gedruckt werden soll</param>
  ''' <exception cref="ArgumentNullException">Wird geworfen, wenn protocol Nothing ist</exception>
  <Extension()>
  Public Sub Print(protocol As Protocol)

    If protocol Is Nothing Then Throw New ArgumentNullException("protocol")

    Using dlg As New PrintDialog
      dlg.UseEXDialog = True
      dlg.AllowSomePages = True
      dlg.ShowHelp = True
      ' The helper owns the PrintDocument and disposes it at End Using, so Print must run inside
      ' this block.
      Using ph As New ProtocolPrintHelper(protocol)
        dlg.Document = ph.PrintDoc
        ' Margins are in hundredths of an inch: left 40, right 80, top 40, bottom 40.
        Dim margins As New Margins(40, 80, 40, 40)
        ph.PrintDoc.DefaultPageSettings.Margins = margins
        ' Drawing coordinates start at the margin corner, so the helper draws from (0,0).
        ph.PrintDoc.OriginAtMargins = True
        If dlg.ShowDialog = DialogResult.OK Then
          ph.PrintDoc.Print()
        End If

      End Using
    End Using

  End Sub

End Module
