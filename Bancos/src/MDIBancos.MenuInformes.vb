Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MetroFramework
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices.Marshal
Imports System.IO.Ports

Partial Public Class MDIBancos
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' All handlers follow the same steps. They set ModuloCodigo, ask Entrar_OpciondeMenu, and open
    ''' the screen only on a nonzero result. Button permissions are applied after that.
    ''' </summary>
    Private Sub MenuItem76_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The form is created before the access check, so its constructor runs even for a user who
        ' is then denied; in that case f is simply never shown.
        ' EmitidosPorProveedorToolStripMenuItem_Click sets this same key for the same form class.
        Dim f As New ChequesEmitidosXProveedor
        ' ModuloCodigo is the key looked up in the permission tables, not the form's class name.
        ' Both calls below read the same value, so it has to be set before the access check.
        ModuloCodigo = "ChequesEmitidosXProveedor"
        ' A result of 0 means access is denied and the screen is never opened. Any other value
        ' lets it open.
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            ' On denial the handler ends here, and ModuloCodigo keeps the denied key until the
            ' next handler overwrites it, because every handler writes to that one shared field.
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            ' Permissions are applied only after AbreForm. If Otorgarpermisos_reportes returns
            ' False, the message is shown but nothing here closes the screen.
            AbreForm(f)
            ' The four table names are passed as literal strings, and every handler passes the
            ' same four. Renaming a table means changing each call.
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler sets no ModuloCodigo and makes no Entrar_OpciondeMenu call before
    ''' VerificarModulos, unlike the screen handlers around it.
    ''' </summary>
    Private Sub MódulosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MódulosToolStripMenuItem.Click
        VerificarModulos()
    End Sub

    Private Sub ResumenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The class name ends in Recaudador but the key below does not, so the key cannot be
        ' derived from the form's type name.
        Dim f As New ResumenDepositosRealizadosRecaudador
        ' ToolStripMenuItem13_Click uses this same key. One permission entry therefore controls
        ' both menu entries.
        ModuloCodigo = "ResumenDepositosRealizados"
        ' Testing for 0 here and for False in the other menu file works the same way, because
        ' under VB's conversion rules False corresponds to 0 whichever type the function returns.
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            ' AbreForm first looks for an open MDI child whose Name matches f's. On a match it
            ' disposes f and focuses that child. Otherwise it makes f a child of this window and
            ' shows it.
            AbreForm(f)
            ' The argument order differs from Entrar_OpciondeMenu: module key, system number and
            ' user come first, the four table names follow, then the button, and the company code
            ' comes last.
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub PorFechaDeVentaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' DepositoFechaVenta is opened under a key equal to its class name, the same pairing
        ' ToolStripMenuItem14_Click uses.
        Dim f As New DepositoFechaVenta
        ' ToolStripMenuItem14_Click uses this same key, so one permission entry controls both menu
        ' entries.
        ModuloCodigo = "DepositoFechaVenta"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub AnuladosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The form class RangoChequesAnulados does not appear in the key at all, so searching the
        ' code by the key will not find this form.
        Dim f As New RangoChequesAnulados
        ' Here the key is a phrase with spaces that does not match the form's class name.
        ' ToolStripMenuItem9_Click uses the identical phrase. Both strings have to stay equal to
        ' the stored module name.
        ModuloCodigo = "Listado de Cheques Anulados"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub AnularChequeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnularChequeToolStripMenuItem.Click
        Dim f As New AnularCheque
        ' The key contains a space that the class name AnularCheque lacks. Both permission calls
        ' receive it unchanged.
        ModuloCodigo = "Anular Cheque"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            ' On this screen cmdAnular is the button governed by the permission, not cmdActualiza.
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdAnular, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub BilletesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BilletesToolStripMenuItem.Click
        Dim f As New Billetes
        ' Billetes is a maintenance screen, so its permission step below uses the eight-button
        ' call rather than the single report button.
        ModuloCodigo = "Billetes"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            ' Maintenance screens use the _sin_reporte variant, which receives eight navigation
            ' and editing buttons instead of one report button. Empresa passes the same buttons in
            ' the same order: Anterior, Primero, Siguiente, Ultimo, Eliminar, Buscar, Nuevo,
            ' Modificar.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdAnterior, f.cmdPrimero, f.cmdSiguiente, f.cmdUltimo, f.cmdEliminar, f.cmdBuscar, f.cmdNuevo, f.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub DesgloseDeBilletesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DesgloseDeBilletesToolStripMenuItem.Click
        Dim f As New DesgloseBilletes
        ' The key "Desglose de Billetes" is the spaced form of the class name DesgloseBilletes.
        ' Only the spaced text is passed to the permission calls.
        ModuloCodigo = "Desglose de Billetes"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            ' On this screen cmdAceptar is the button governed by the permission.
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdAceptar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ControlDeNoConciliadosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Here the form is a report range screen, and its permission call below governs only
        ' cmdActualiza.
        Dim f As New RangoNoConcBancaria
        ' ToolStripMenuItem18_Click opens the same form under the same key. Access to either menu
        ' entry follows one permission entry.
        ModuloCodigo = "RangoNoConcBancaria"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub EmpresaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmpresaToolStripMenuItem.Click
        Dim f As New Empresa
        ' The key matches the class name Empresa exactly, as it does for Billetes and Banco.
        ModuloCodigo = "Empresa"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            ' The button order matches the Billetes call. Both screens expose the same eight
            ' command buttons by name.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdAnterior, f.cmdPrimero, f.cmdSiguiente, f.cmdUltimo, f.cmdEliminar, f.cmdBuscar, f.cmdNuevo, f.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim f As New RangoIngEgreso
        ModuloCodigo = "RangoLIbroBancos"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem21.Click
        ' ObligacionesPendientesToolStripMenuItem_Click sets this same key for the same form, so
        ' one permission entry governs both menu entries.
        Dim f As New RangoObliPendientes
        ModuloCodigo = "RangoObliPendientes"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem20.Click
        ' DisponibilidadesToolStripMenuItem_Click opens the same form under this key, so access to
        ' either entry follows one permission entry.
        Dim f As New RangoMaestroCuentas
        ModuloCodigo = "RangoMaestroCuentas"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem19.Click
        ' ExtractoDeCuentasToolStripMenuItem_Click sets the same key for the same form class.
        Dim f As New RangoExtractoCuentas
        ModuloCodigo = "RangoExtractoCuentas"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem18.Click
        Dim f As New RangoNoConcBancaria
        ' This is the same key and form as ControlDeNoConciliadosToolStripMenuItem_Click.
        ModuloCodigo = "RangoNoConcBancaria"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            ' If the copy opened from ControlDeNoConciliadosToolStripMenuItem_Click is still open
            ' under the same Name, AbreForm focuses that copy and disposes this f instead of
            ' showing a second window.
            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem17.Click
        Dim f As New RangoConcBancaria
        ' ControlToolStripMenuItem_Click shares this key. It differs by one letter from
        ' RangoConciBancaria in the next handler, which is a separate form with its own permission
        ' entry.
        ModuloCodigo = "RangoConcBancaria"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem16.Click
        Dim f As New RangoConciBancaria
        ' ResumenToolStripMenuItem1_Click sets this same key for the same form, so the two entries
        ' are granted together.
        ModuloCodigo = "RangoConciBancaria"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem14.Click
        Dim f As New DepositoFechaVenta
        ' This repeats the key and form of PorFechaDeVentaToolStripMenuItem_Click, so both entries
        ' rise or fall with one permission entry.
        ModuloCodigo = "DepositoFechaVenta"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem13.Click
        Dim f As New ResumenDepositosRealizadosRecaudador
        ' As in ResumenToolStripMenuItem_Click, the key is shorter than the class name
        ' ResumenDepositosRealizadosRecaudador.
        ModuloCodigo = "ResumenDepositosRealizados"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        Dim f As New RangoChequesDepositados
        ' The key "DepositosRealizados" does not match the form RangoChequesDepositados. Access
        ' follows the key, so renaming the form does not affect permissions.
        ModuloCodigo = "DepositosRealizados"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click

        Dim f As New RangoChequesAnulados
        ' This phrase must stay identical to the one in AnuladosToolStripMenuItem_Click, or the
        ' two entries will be granted separately.
        ModuloCodigo = "Listado de Cheques Anulados"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        Dim f As New RangoImpreCheque
        ' ImpresiónToolStripMenuItem_Click opens the same form under the same key.
        ModuloCodigo = "RangoImpreCheque"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub BancoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BancoToolStripMenuItem.Click
        Dim f As New Banco
        ' Banco is another eight-button maintenance screen. Its call below passes the buttons in
        ' the same order as Billetes and Empresa.
        ModuloCodigo = "Banco"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdAnterior, f.cmdPrimero, f.cmdSiguiente, f.cmdUltimo, f.cmdEliminar, f.cmdBuscar, f.cmdNuevo, f.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub TipoDeCréditoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TipoDeCréditoToolStripMenuItem.Click
        Dim f As New TipoCredito
        ' The key is display text with an accented letter, while the class is TipoCredito. The
        ' accent must be kept exactly as written, since both permission calls receive this text.
        ModuloCodigo = "Tipo de Crédito"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdAnterior, f.cmdPrimero, f.cmdSiguiente, f.cmdUltimo, f.cmdEliminar, f.cmdBuscar, f.cmdNuevo, f.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub

    Private Sub ConfiguraciónDelSistemaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfiguraciónDelSistemaToolStripMenuItem.Click
        Dim f As New Sistemas
        ' The key is spaced display text with an accent and does not match the form class
        ' Sistemas. It is also unrelated to the "SISTEMAS" table name passed to the permission
        ' call.
        ModuloCodigo = "Configuración del Sistema"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", vbCritical, "Control de Acceso")
        Else

            AbreForm(f)
            ' The eight buttons are passed in the fixed order Anterior, Primero, Siguiente,
            ' Ultimo, Eliminar, Buscar, Nuevo, Modificar. This step runs only after AbreForm has
            ' shown or focused the window.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", f.cmdAnterior, f.cmdPrimero, f.cmdSiguiente, f.cmdUltimo, f.cmdEliminar, f.cmdBuscar, f.cmdNuevo, f.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
            End If
        End If
    End Sub
End Class
