''' <summary>
''' "Anular Cheque": CambioUbiCheque's screen (a cheque of an account found by bank, account and
''' cheque number, among those not annulled yet, and shown), whose button annuls the cheque through
''' SentDebitos.Anular once the user confirms, instead of saving a new location. The location's box
''' and labels are taken off the form: off it they have no BindingContext, so the bindings
''' CambioUbiCheque's datosCheque gives them stay idle.
''' </summary>
Public Class AnularCheque
    Inherits CambioUbiCheque

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    Public Overrides Sub texto()
        MyBase.texto()
        cmdAnular.Text = "&Anular Cheque"
        Me.Tool1.SetToolTip(Me.cmdAnular, "Anula el Cheque")
    End Sub

    ''' <summary>
    ''' Annuls only when the three required fields are filled and the user answers Yes. The cheque
    ''' is identified by TextBox3.Tag (its CODDEBITO); the rest of what is shown goes to the audit.
    ''' </summary>
    Protected Overrides Sub cmdAnular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Validaciones() Then
            Dim F As New frmMensaje
            F.lblMensaje.Text = "Esta seguro de que desea anular el cheque Nº " & TextBox3.Text & " ?"
            F.ShowDialog()
            If F.DialogResult = DialogResult.Yes Then
                If New SentDebitos.SentDebitos().Anular(CLng(Val(TextBox3.Tag)), TextBox3.Text, Label2.Text.Trim, TextBox2.Text, Label9.Text.Trim, TxtMoneda1.TxtMonedaBase, Fecha1.FechaCadena, TextBox4.Text.Trim, TxtMoneda2.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, UsuCodigo, EmpCodigo) Then
                    Mensaje("Cheque Anulado")
                    Limpiar()
                Else
                    Mensaje("El Cheque no fue Anulado")
                End If
            End If
        End If

    End Sub

End Class
