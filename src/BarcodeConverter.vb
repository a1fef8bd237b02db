''' <summary>
''' Class BarcodeConverter gives the material number that a scanned barcode carries.
''' </summary>
''' <remarks></remarks>
Public Class BarcodeConverter

    ''' <summary>
    ''' The material number is the barcode without surrounding blanks; a barcode that holds
    ''' nothing gives an empty string.
    ''' </summary>
    Public Function ConvertToMaterialNr(ByVal barcode As String) As String
        If barcode Is Nothing Then Return ""
        Return barcode.Trim()
    End Function

End Class
