Partial Public Class clsStampaModelloSintetico

    ''' <summary>
    ''' The sheet of one H row, from template 6.pdf: Dato holds the AU001 values at the index of
    ''' their suffix, 1 to 138, with the layout of the ordinary form's sheet 12.
    ''' </summary>
    Public Sub CreaFoglio6(ByVal Dato() As String, ByVal PROGRESSIVO As String, ByVal MODULO As String, ByVal CF As String)
        SalvaFile(clsStampaModelloOrdinario.FoglioH(PathModelli & "\6.pdf", Dato, MODULO, CF))
    End Sub

End Class
