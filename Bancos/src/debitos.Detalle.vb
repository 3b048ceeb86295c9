' Handles the detail lines of a debit form: removing a selected line, resetting the amount box,
' loading orders and swapping paired hover buttons. Deletion asks for confirmation and removes row
' Linea-1 from the detordenpago table. It then recomputes totals and rebinds DataGrid1 to its last
' row. The form-level Linea, EstadoDetalle and detordenpago, plus the state of cmdGrabar and
' cmdNuevo, decide what each step does.
Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class debitos
    Inherits System.Windows.Forms.Form

#Region " Código generado por el Diseñador de Windows Forms "
#End Region


    'declaraciones generales


    Private Sub EliminarLinea()
        ' Codigo holds the amount read from TxtMoneda1 before the fields are cleared, so
        ' CONTROLNUEVO can restore it if no lines remain.
        Dim Codigo As Decimal
        Codigo = 0
        If Linea >= 0 Then
            Dim frm As frmMensaje

            ' With TextBox17 empty no detail is being handled, so the selection is dropped and
            ' focus returns to TextBox17 without asking; a failing UnSelect is ignored.
            If TextBox17.Text = "" Then
                Try
                    DataGrid1.UnSelect(DataGrid1.CurrentRowIndex)
                Catch ex As Exception
                Finally
                    TextBox17.Focus()
                End Try
                Exit Sub
            End If

            frm = New frmMensaje
            frm.lblMensaje.Text = "Desea eliminar este detalle?"
            frm.ShowDialog()


            Codigo = TxtMoneda1.Text.Trim


            If frm.DialogResult = DialogResult.Yes Then
                ' Deletion happens only in edit mode, recognised by the save button caption
                ' "&Grabar Mod." or a disabled cmdNuevo; otherwise the user is told to click
                ' Modificar.
                If cmdGrabar.Text = "&Grabar Mod." Or cmdNuevo.Enabled = False Then
                    Dim del As New DataSet
                    Dim fila As Integer
                    ' Linea is used as one-based, so Linea 3 deletes Rows(2); after the reset to
                    ' 0, a repeat click targets index -1, which throws and shows "Seleccione una
                    ' Linea!".
                    fila = Linea - 1
                    Linea = 0
                    Try
                        detordenpago.Rows(fila).Delete()
                        ' With saving enabled, the account fields are cleared and totals
                        ' recomputed before CONTROLNUEVO sets the amount; otherwise only the
                        ' detail entry boxes are emptied.
                        If cmdGrabar.Enabled Then
                            TextBox19.Text = ""
                            TxtMoneda4.Text = "" 'NRO. CUENTA
                            TxtMoneda8.Text = "" 'cuenta contable
                            TextBox22.Text = "" 'nombre de la cuenta contable
                            Call totales()
                            'agregado para que si es automatico mantenga el importe
                            CONTROLNUEVO(Codigo)

                        Else ' limpio los objetos de carga de detalle
                            TextBox17.Text = ""
                            TextBox18.Text = ""
                        End If


                    Catch ex As Exception
                        Mensaje("Seleccione una Linea!")
                    End Try
                    ' EstadoDetalle returns to 0 whether the delete worked or raised an error.
                    EstadoDetalle = 0
                Else
                    Mensaje("Haga click en Modificar")
                End If
            Else
                DataGrid1.UnSelect(DataGrid1.CurrentRowIndex)
            End If
            frm.Dispose()
        End If
        ' After every outcome the grid is rebound: with 4 rows the current cell moves to row 3,
        ' column 0; with none, styles and source are cleared.
        If detordenpago.Rows.Count <> 0 Then
            DataGrid1.DataSource = detordenpago
            Dim numero As Integer
            numero = detordenpago.Rows.Count - 1
            Dim grilla As New DataGridCell(numero, 0)
            DataGrid1.CurrentCell = grilla
        Else
            DataGrid1.TableStyles.Clear()
            DataGrid1.DataSource = Nothing

        End If
    End Sub

    'agregado para que si es automatico mantenga el importe
    Public Sub CONTROLNUEVO(ByVal IMP As Decimal)
        ' TOTAL stays 0 unless the table is empty and IMP is nonzero: IMP 150 with no rows left
        ' shows 150, while any remaining row gives 0.
        Dim TOTAL As Decimal
        TOTAL = 0
        If detordenpago.Rows.Count = 0 And IMP <> 0 Then
            TOTAL = IMP
        End If
        TxtMoneda1.Text = TOTAL
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        Dim IMPORTE As Integer
    End Sub

    Private Sub cmdCargarOrdenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCargarOrdenes.Click        
        ' Orders are loaded only while editing and for a chosen supplier: the key that its search
        ' and its check keep in TextBox17.Tag, which cargarOrdenes reads from TextBox12.Tag.
        TextBox12.Tag = TextBox17.Tag
        If cmdGrabar.Enabled And Val(TextBox12.Tag) <> 0 Then
            Call cargarOrdenes()
        End If
    End Sub

    Private Sub Volcar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar1.Click
    End Sub

    ''' <summary>
    ''' Volcar1 and Volcar2 form a hover pair: moving over Volcar1 shows Volcar2, whose click calls
    ''' agregarDetalle, and leaving Volcar2 swaps back.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        agregarDetalle()
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    ''' <summary>
    ''' Borrar1 and Borrar2 swap the same way, with Borrar2's click calling EliminarLinea.
    ''' </summary>
    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarLinea()
    End Sub

    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    ''' <summary>
    ''' These handlers take no action, so grid navigation and typing in TextBox17, TextBox8 or
    ''' TextBox19 trigger nothing here.
    ''' </summary>
    Private Sub DataGrid1_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles DataGrid1.Navigate

    End Sub

    Private Sub TextBox17_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox17.TextChanged

    End Sub

    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged

    End Sub

    Private Sub TextBox19_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox19.TextChanged

    End Sub

  
End Class
