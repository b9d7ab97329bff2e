Partial Public Class SystemParameter

  ''' <summary>
  ''' The values of the column ValueType: 1=Integer, 2=real, 3=Date, 4=Datetime, 5=bit, 6=varchar;
  ''' 7 to 10 are the kinds the dialogs of 016 choose.
  ''' </summary>
  Public Enum ValueTypes As Integer
    Int = 1
    Dec = 2
    Datum = 3
    DateTime = 4
    Bool = 5
    Text = 6
    ''' <summary>Text chosen through the path, file, printer or font dialog; stored as text, never a password.</summary>
    Picture = 7
    ''' <summary>A colour from the colour dialog, stored and read as its ARGB integer.</summary>
    Color = 8
    ''' <summary>A month and year from the date dialog, stored and read as a date.</summary>
    MonthYear = 9
    ''' <summary>A full date (day, month and year) from the date dialog, stored and read as a date.</summary>
    FullDate = 10
  End Enum

End Class
