''' <summary>
''' "Formato de Cheque": the cheque layout (CHEQUERA.NOMREPORT, the name of the .rpt that debitos,
''' ConciCheque and DesConciCheque print the cheque with, one of Cheques' layouts) of each
''' chequebook of an account. It is the Chequera screen, the account picked as there, with only
''' Modificar: the grid's layout column is the one edited, and Grabar saves it through
''' SentChequeras.Chequera.Modificar (Insertar always stores it empty).
''' </summary>
Public Class FormatoCheque

    ''' <summary>Only the layout of the lines there are is edited: no line is added nor deleted.</summary>
    Protected Overrides Sub Editar(ByVal si As Boolean)
        dgChequera.ReadOnly = Not si
        For Each columna As DataGridViewColumn In dgChequera.Columns
            columna.ReadOnly = columna IsNot NOMREPORT
        Next
    End Sub

End Class
