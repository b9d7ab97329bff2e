Partial Class DriversWindow

End Class
