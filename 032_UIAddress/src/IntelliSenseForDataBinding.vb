' Declares an empty IntelliSenseForDataBinding class that holds no members or logic.
Imports Api.ContainersCleaning
Public Class IntelliSenseForDataBinding


End Class
