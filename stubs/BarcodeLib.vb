' Stands in for the BarcodeLib library (the program only constructs a Barcode).
Namespace Global.BarcodeLib
    Public Class Barcode
    End Class
End Namespace
