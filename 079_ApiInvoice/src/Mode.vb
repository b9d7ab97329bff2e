''' <summary>
''' Modes of the invoice line templates (068). ReadOnly is 0, as UI.Invoice.Mode.Display is, which
''' the template selector compares with it.
''' </summary>
Public Enum Mode As Integer
    [ReadOnly] = 0
End Enum
