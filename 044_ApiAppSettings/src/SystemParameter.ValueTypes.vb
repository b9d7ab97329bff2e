Partial Public Class SystemParameter

  ''' <summary>
  ''' The values of the column ValueType: 1=Integer, 2=real, 3=Date, 4=Datetime, 5=bit, 6=varchar.
  ''' </summary>
  Public Enum ValueTypes As Integer
    Int = 1
    Dec = 2
    Datum = 3
    DateTime = 4
    Bool = 5
    Text = 6
  End Enum

End Class
