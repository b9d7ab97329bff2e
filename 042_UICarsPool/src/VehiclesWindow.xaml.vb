Imports Api.CarsPool
Partial Class VehiclesWindow

End Class
