''' <summary>
''' Empty code-behind: the control defines no handlers, properties or fields of its own.
''' </summary>
Public Class RcptNbrGenerationControl

End Class
