Imports Api.Common
Imports Api.TechnicalData
Imports System.Drawing
Imports System.Drawing.Printing
Imports Api.ReportServer


''' <summary>
''' Lays out one protocol over as many pages as needed. The counter and remaining text carry over
''' between PrintPage calls of a print job.
''' </summary>
Class ProtocolPrintHelper
  Implements IDisposable

#Region " Fields "
  Private ReadOnly protocol As Protocol
  Private disposedValue As Boolean  ' So dass Dispose mehrfach aufgerufen wird
  Private WithEvents docToPrint As New Printing.PrintDocument
  Private protocolText As String
  ''' <summary>
  ''' Stays 0 until the header has been drawn; after that, pages print only the remaining text.
  ''' </summary>
  Private counter As Integer = 0
  Private x As Single
  Private y As Single
  Private dy As Single


#End Region

#Region " Constructor "
  Public Sub New(protocol As Protocol)
    If protocol Is Nothing Then Throw New ArgumentNullException("protocol")
    Me.protocol = protocol
  End Sub
#End Region

#Region " Properties "


  ''' <summary>
  ''' Das zu  druckende Dokument (die Seitenbeschreibungen)
  ''' </summary>
  ''' <value>Printing.PrintDocument</value>
  Public ReadOnly Property PrintDoc As Printing.PrintDocument
    Get
      Return docToPrint
    End Get
  End Property
#End Region

#Region " Methods "

  ''' <summary>
  ''' Füllt den Inhalt der Druckseite aus... In jedem Durchgang wird 
  ''' eine Seite ausgefüllt und der Inhalt für den nächsten Durchgang
  ''' eingeschränkt. Wird print document aufgerufen, wenn sendeseite
  ''' aufgerufen wird...
  ''' </summary>
  Private Sub document_PrintPage(ByVal sender As Object, ByVal args As PrintPageEventArgs) Handles docToPrint.PrintPage

    ' charactersOnPage und linesPerPage ist call by Ref (Ausgabegröße)
    Dim charactersOnPage As Integer = 0
    Dim linesPerPage As Integer = 0
    x = 0
    y = 0
    Dim HeadlineFont = New Font("Arial", 20, FontStyle.Bold)
    Dim MidHeadlineFont = New Font("Arial", 14, FontStyle.Regular)
    Dim NormalFont = New Font("Arial", 12, FontStyle.Regular)
    If (counter = 0) Then

      x = 0
      y = 0
      Dim protocolHeadline As String = "Protokoll - " + protocol.ProtocolDesc
      Dim protocolTypeText As String = "Protokolltyp: " + protocol.ProtocolTypeCodeObj.ToString
      Dim protocolDateText As String = "Protokolldatum: " + protocol.ProtocolDate.ToString
      Dim protocolDateEdited As String = "Aenderungsdatum: " + protocol.DateEdited.ToShortDateString
      Dim protocolUserEdited As String = "Erfasser: " + protocol.UserEdited
      Dim protocolTextHead As String = "Protokolltext:"
      ' Holds the text still to print. Each page removes the characters that fit.
      protocolText = protocol.ProtocolText
      args.Graphics.DrawString(protocolHeadline, HeadlineFont, Brushes.Black, New PointF(x, y))

      ' dy is one line of the normal font. The headline is followed by a gap of three such lines.
      dy = getFontHeight(NormalFont, args.Graphics)
      y += dy * 3
      args.Graphics.DrawString(protocolTypeText, NormalFont, Brushes.Black, New PointF(x, y))
      dy = getFontHeight(NormalFont, args.Graphics)
      y += dy
      args.Graphics.DrawString(protocolDateText, NormalFont, Brushes.Black, New PointF(x, y))
      y += dy
      args.Graphics.DrawString(protocolDateEdited, NormalFont, Brushes.Black, New PointF(x, y))
      y += dy
      args.Graphics.DrawString(protocolUserEdited, NormalFont, Brushes.Black, New PointF(x, y))
      y += dy * 2
      args.Graphics.DrawString(protocolTextHead, MidHeadlineFont, Brushes.Black, New PointF(x, y))
      ' The text starts one line of the 14-point font below the "Protokolltext:" heading.
      dy = getFontHeight(MidHeadlineFont, args.Graphics)
      y += dy
      args.Graphics.DrawString(protocolText, NormalFont, Brushes.Black, New RectangleF(x, y, args.MarginBounds.Width, args.MarginBounds.Height - y), StringFormat.GenericTypographic)
      counter += 1
    End If

    Dim length As Integer
    ' charactersOnPage and linesPerPage are filled ByRef with what fits into the margin width
    ' and the height left below y.
    Dim layoutSize As New SizeF(args.MarginBounds.Width, args.MarginBounds.Height - y)
    args.Graphics.MeasureString(protocolText, NormalFont, layoutSize, StringFormat.GenericTypographic, charactersOnPage, linesPerPage)
    args.Graphics.DrawString(protocolText, NormalFont, Brushes.Black, New RectangleF(New PointF(x, y), layoutSize), StringFormat.GenericTypographic)
    length = protocolText.Length

    ' Drops the characters already printed, so the next PrintPage starts where this page ended.
    protocolText = protocolText.Remove(0, charactersOnPage)
    length = protocolText.Length
    ' soll weiter gedruckt werden 
    args.HasMorePages = (length > 0)
    HeadlineFont.Dispose()
    MidHeadlineFont.Dispose()
    NormalFont.Dispose()
  End Sub


  Private Function getFontHeight(font As Font, graphics As Graphics) As Single
    Dim size As Single = font.GetHeight(graphics)
    Return size * 1.0F
  End Function
#End Region

#Region " IDisposable Support "
  ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster korrekt zu implementieren.

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    ' disposedValue makes repeated Dispose calls do nothing. Only the PrintDocument is released.
    If Not Me.disposedValue Then
      If disposing Then
        If docToPrint IsNot Nothing Then
          docToPrint.Dispose()
          docToPrint = Nothing
        End If

      End If

    End If
    Me.disposedValue = True
  End Sub

  ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster korrekt zu implementieren.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Löschen Sie diesen Code nicht. Fügen Sie Bereinigungscode in Dispose(disposing As Boolean) weiter oben ein.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
