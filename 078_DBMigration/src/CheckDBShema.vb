Imports System.Activities

Partial Public Class CheckDBShema
    Inherits Activity

End Class
