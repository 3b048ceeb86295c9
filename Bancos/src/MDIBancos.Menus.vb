' Menu handlers for the banking MDI main window. Each item builds its form, asks
' sentFuncion.Entrar_OpciondeMenu whether user UsuCodigo may enter the module named in
' ModuloCodigo for EmpCodigo and NumSistemas, and shows "Acceso Denegado" on a False answer.
' Report windows open through AbreForm and then pass their cmdActualiza button to
' Otorgarpermisos_reportes, while maintenance windows pass eight navigation and editing buttons to
' Otorgarpermisos_sin_reporte. ModuloCodigo is shared state that every handler except the About
' box overwrites before its checks. Reconciliation windows skip AbreForm, open modally with
' ShowDialog and are disposed after closing.
Partial Public Class MDIBancos
    Inherits Form

    ''' <summary>
    ''' Abre ventana de Cheques Emitidos Por Concepto
    ''' </summary>
    Private Sub EmitidosPorConceptoToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' The form is constructed before the access check, so its constructor runs even when
        ' access is then denied; in that case the instance is neither shown nor disposed here.
        Dim chequesemi As New ChequesEmitidosC
        ' ModuloCodigo must be assigned before both permission calls because each receives its
        ' current value; the handlers below all follow this set-then-check order.
        ModuloCodigo = "ChequesEmitidosC"

        ' Only a False result blocks the window; any other result falls into the Else branch and
        ' opens it.
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            ' AbreForm runs first, so the window is already visible as an MDI child when its
            ' button permissions are applied on the next line.
            AbreForm(chequesemi)
            ' Report windows expose a single action button, cmdActualiza, so the report variant
            ' takes one button. The four table-name literals are passed unchanged by every handler
            ' in this file.
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", chequesemi.cmdActualiza, EmpCodigo) Then
                ' A False result only shows a notice; the window opened above stays open.
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Abre ventana de Rango de Depositos Realizados
    ''' </summary>
    Private Sub DetalleToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' The module key "DepositosRealizados" is not the form's class name, so both permission
        ' calls are keyed by this string and not by RangoChequesDepositados.
        Dim depo As New RangoChequesDepositados
        ModuloCodigo = "DepositosRealizados"
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(depo)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", depo.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Abre ventana de Extracto de Cuentas
    ''' </summary>
    Private Sub ExtractoDeCuentasToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' RangoExtractoCuentas is another report window and follows the same open-then-grant
        ' order, with cmdActualiza as its only controlled button.
        Dim rangext As New RangoExtractoCuentas
        ModuloCodigo = "RangoExtractoCuentas"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(rangext)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", rangext.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If


    End Sub

    ''' <summary>
    ''' Abre ventana de Distribucion de cheques emitidos
    ''' </summary>
    Private Sub EmitidosToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' The report window for distributing issued cheques, keyed by its class name
        ' RangoDistriCheques.
        Dim distri As New RangoDistriCheques
        ModuloCodigo = "RangoDistriCheques"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(distri)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", distri.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If


        End If


    End Sub

    ''' <summary>
    ''' Ventana de Obligaciones pendientes
    ''' </summary>
    Private Sub ObligacionesPendientesToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' The local name distri is reused from the previous handler, but here it holds a
        ' RangoObliPendientes; each local lives only inside its own handler.
        Dim distri As New RangoObliPendientes
        ModuloCodigo = "RangoObliPendientes"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(distri)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", distri.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If


        End If

    End Sub

    ''' <summary>
    ''' Abre ventana de Rango de Conciliacion Anules
    ''' </summary>
    Private Sub ControlToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' RangoConcBancaria is a different class from RangoConciBancaria, which the summary
        ' handler further down opens; the two keys differ by a single letter.
        Dim conciban As New RangoConcBancaria
        ModuloCodigo = "RangoConcBancaria"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(conciban)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", conciban.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Abre ventana de Configuracion de Pc
    ''' </summary>
    Private Sub ConfiguraciónPCToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfiguraciónPCToolStripMenuItem.Click
        ' Pc is a maintenance window, so it is granted its eight record buttons through
        ' Otorgarpermisos_sin_reporte rather than a single cmdActualiza.
        Dim conf As New Pc
        ModuloCodigo = "Pc"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(conf)
            ' VB identifiers are case-insensitive, so cmdbuscar is written in lower case here
            ' without any effect on binding.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", conf.cmdAnterior, conf.cmdPrimero, conf.cmdSiguiente, conf.cmdUltimo, conf.cmdEliminar, conf.cmdbuscar, conf.cmdNuevo, conf.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Despite the update wording, ActualizaCheDif is treated like a report window: only its
    ''' cmdActualiza button goes through Otorgarpermisos_reportes.
    ''' </summary>
    Private Sub ActualizaciónChequesDiferídosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ActualizaciónChequesDiferídosToolStripMenuItem.Click
        Dim actu As New ActualizaCheDif
        ModuloCodigo = "ActualizaCheDif"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(actu)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", actu.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If


        End If
    End Sub

    ''' <summary>
    ''' Abre Conciliacion de Debitos
    ''' </summary>
    Private Sub ConciliaciónDeChequesToolStripMenuItem_Click_2(sender As Object, e As EventArgs) Handles ConciliaciónDeChequesToolStripMenuItem.Click
        Dim conciban As New ConciCheque

        ' This key is descriptive text with accents rather than a class name; any change in
        ' spelling or accents changes the key passed to both access calls.
        ModuloCodigo = "Conciliación de Débitos"
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            ' ShowDialog blocks until the dialog is closed, so the permissions go to the dialog's
            ' own buttons before it opens; AbreForm's single-instance check does not apply to
            ' this form. The argument order is Anterior, Primero, Siguiente, Ultimo, Eliminar,
            ' Buscar, Nuevo, Modificar.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", conciban.cmdAnterior, conciban.cmdPrimero, conciban.cmdSiguiente, conciban.cmdUltimo, conciban.cmdEliminar, conciban.cmdBuscar, conciban.cmdNuevo, conciban.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If
            ' ShowDialog returns only when the user closes the dialog, so the rest of the handler
            ' waits for that.
            conciban.ShowDialog()
            ' A form closed after ShowDialog is hidden, not disposed, so it is disposed explicitly
            ' here to release its handle and controls.
            conciban.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Abre Conciliacion de Creditos
    ''' </summary>
    Private Sub ConciliaciónDeDepósitosToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles ConciliaciónDeDepósitosToolStripMenuItem.Click
        ' ConciliacionCreditos is opened modally like ConciCheque, but its buttons are not passed
        ' to the permission call.
        Dim conciban As New ConciliacionCreditos
        ' These eight buttons are created locally and never added to any form; they only fill the
        ' button parameters of Otorgarpermisos_sin_reporte.
        Dim btnAnterior As New Button
        Dim btnPrimero As New Button
        Dim btnSiguiente As New Button
        Dim btnUltimo As New Button
        Dim btnNuevo As New Button
        Dim btnModificar As New Button
        Dim btnEliminar As New Button
        Dim btnBuscar As New Button

        ' The key contains accents and a space, so it has to match character for character
        ' wherever this module is registered for Entrar_OpciondeMenu.
        ModuloCodigo = "Conciliación de Depósitos"
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            ' The dialog runs to completion and is disposed before the permission call, so that
            ' call receives only the local buttons created above.
            conciban.ShowDialog()
            conciban.Dispose()
            ' The local buttons are passed in the same slot order as the other maintenance
            ' handlers, with Eliminar before Buscar and Nuevo before Modificar.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", btnAnterior, btnPrimero, btnSiguiente, btnUltimo, btnEliminar, btnBuscar, btnNuevo, btnModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The currency and exchange-rate maintenance window, opened through AbreForm and then granted
    ''' its eight buttons.
    ''' </summary>
    Private Sub MonedasYCotizaciónToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MonedasYCotizaciónToolStripMenuItem.Click
        ' The local variable is named after its own class, which VB allows; in this handler,
        ' moneda refers to the instance, not the type.
        Dim moneda As New Moneda
        ModuloCodigo = "Moneda"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(moneda)
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", moneda.cmdAnterior, moneda.cmdPrimero, moneda.cmdSiguiente, moneda.cmdUltimo, moneda.cmdEliminar, moneda.cmdBuscar, moneda.cmdNuevo, moneda.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Ventana de Rango Impresion cheques electronicos
    ''' </summary>
    Private Sub ImpresiónToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' RangoImpreCheque is a report-style window, so only cmdActualiza is passed to
        ' Otorgarpermisos_reportes.
        Dim rangoimpre As New RangoImpreCheque
        ModuloCodigo = "RangoImpreCheque"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(rangoimpre)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", rangoimpre.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' The key here is the descriptive text "Tipo de Comprobante" and not the class name
    ''' Comprobante.
    ''' </summary>
    Private Sub TipoComprobanteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TipoComprobanteToolStripMenuItem.Click
        Dim comprob As New Comprobante
        ModuloCodigo = "Tipo de Comprobante"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(comprob)
            ' Comprobante names its search button cmdBuscarCodigo, which goes into the same search
            ' slot that other forms fill with cmdBuscar.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", comprob.cmdAnterior, comprob.cmdPrimero, comprob.cmdSiguiente, comprob.cmdUltimo, comprob.cmdEliminar, comprob.cmdBuscarCodigo, comprob.cmdNuevo, comprob.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' The About box has no access check and leaves ModuloCodigo untouched; it is shown modally and
    ''' disposed once closed.
    ''' </summary>
    Private Sub AcercaDeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AcercaDeToolStripMenuItem.Click
        Dim acerca As New AcercaDe
        acerca.ShowDialog()
        acerca.Dispose()
    End Sub

    ''' <summary>
    ''' Abre ventana Madre
    ''' </summary>
    Private Sub MadreToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MadreToolStripMenuItem.Click
        ' Madre is opened after the entry check only; no button permissions are applied afterward,
        ' so any user who passes Entrar_OpciondeMenu gets the form's default button states.
        Dim madre As New Madre
        ModuloCodigo = "Madre"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(madre)
        End If
    End Sub

    ''' <summary>
    '''  Verifica si la ventana abierta, no lo esta volver abrir y pasa a primer plano.
    ''' </summary>
    ''' <param name="formulario"></param>
    Public Sub AbreForm(formulario As Form)
        ' Receives a newly built form and either shows it as a child of this window or, when a
        ' child with the same Name is already open, throws the new one away and focuses the
        ' existing one.
        Dim indice As Integer
        Dim hijo As Form
        ' MdiChildren is read on every pass; with no open children, Length is 0, the loop runs
        ' from 0 to -1, and the body is skipped.
        For indice = 0 To Me.MdiChildren.Length - 1
            hijo = Me.MdiChildren(indice)
            ' Is compares the two Name strings as object references, not by character-by-character
            ' equality, so a match depends on both forms holding the same string instance.
            If hijo.Name Is formulario.Name Then
                ' The new instance was never shown, so it is disposed here, but the caller still
                ' holds a reference to it after this method returns.
                formulario.Dispose()
                ' Focus activates the existing child, so the user sees that window instead of
                ' getting a second copy.
                hijo.Focus()
                ' Return skips the MdiParent and Show steps below, so the duplicate never appears.
                Return
            End If
        Next
        ' MdiParent must be set before Show so that the form opens inside this window's client
        ' area rather than as a separate top-level window.
        formulario.MdiParent = Me
        formulario.Show()
        ' Refresh repaints the parent at once so the newly added child is drawn without waiting
        ' for the next paint message.
        Me.Refresh()
    End Sub


    Private Sub DisponibilidadesToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' RangoMaestroCuentas is opened from the availabilities item and keyed by its class name.
        Dim rangmaestro As New RangoMaestroCuentas
        ModuloCodigo = "RangoMaestroCuentas"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(rangmaestro)
            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", rangmaestro.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Abre ventana de Cheques Emitidos Por Proveedor
    ''' </summary>
    Private Sub EmitidosPorProveedorToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Cheques issued per supplier: a report window whose only controlled button is
        ' cmdActualiza.
        Dim chequesemiPProveedor As New ChequesEmitidosXProveedor
        ModuloCodigo = "ChequesEmitidosXProveedor"
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(chequesemiPProveedor)

            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", chequesemiPProveedor.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Abre ventana Rango de Resumen de cuentas
    ''' </summary>
    Private Sub ResumenToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        ' RangoConciBancaria opens the account summary range; this is not the RangoConcBancaria
        ' that the reconciliation control item opens.
        Dim conciban As New RangoConciBancaria
        ModuloCodigo = "RangoConciBancaria"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(conciban)

            If Not sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", conciban.cmdActualiza, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Abre Desconciliacion de cheques
    ''' </summary>
    Private Sub DesconciliacionDeChequesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DesconciliacionDeChequesToolStripMenuItem.Click
        ' DesConciCheque is modal like ConciCheque, so it is kept out of AbreForm and is not
        ' limited to a single instance.
        Dim control As New DesConciCheque

        ' This accented descriptive key pairs with "Conciliación de Débitos" used by the
        ' reconciliation handler; each is checked on its own.
        ModuloCodigo = "Desconciliación de Débitos"
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            ' The dialog is modal: its own buttons get the permissions before it opens.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", control.cmdAnterior, control.cmdPrimero, control.cmdSiguiente, control.cmdUltimo, control.cmdEliminar, control.cmdBuscar, control.cmdNuevo, control.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If
            ' Execution stops here until the user closes the dialog, and only then is it disposed.
            control.ShowDialog()
            control.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Abre Desconciliacion de creditos
    ''' </summary>
    Private Sub DesconciliacionDeCreditosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DesconciliacionDeCreditosToolStripMenuItem.Click
        ' DesconciliacionCreditos follows the same pattern as ConciliacionCreditos: a modal dialog
        ' plus eight local buttons that belong to no form.
        Dim control As New DesconciliacionCreditos

        Dim btnAnterior As New Button
        Dim btnPrimero As New Button
        Dim btnSiguiente As New Button
        Dim btnUltimo As New Button
        Dim btnNuevo As New Button
        Dim btnModificar As New Button
        Dim btnEliminar As New Button
        Dim btnBuscar As New Button
        ' The key "Desconciliación de Depósitos" carries two accented letters, and both must match
        ' for Entrar_OpciondeMenu to grant entry.
        ModuloCodigo = "Desconciliación de Depósitos"
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            ' The dialog is shown and disposed before the permission call, which therefore
            ' receives only the local buttons declared above.
            control.ShowDialog()
            control.Dispose()
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", btnAnterior, btnPrimero, btnSiguiente, btnUltimo, btnEliminar, btnBuscar, btnNuevo, btnModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Abre ventana de Tipos de Cuenta
    ''' </summary>
    Private Sub TipoDeCuentaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TipoDeCuentaToolStripMenuItem.Click
        ' The key is the descriptive text "Tipo de Cuenta", and the window gets the eight-button
        ' maintenance permissions after AbreForm opens it.
        Dim tipocue As New TipoCuenta
        ModuloCodigo = "Tipo de Cuenta"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(tipocue)
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", tipocue.cmdAnterior, tipocue.cmdPrimero, tipocue.cmdSiguiente, tipocue.cmdUltimo, tipocue.cmdEliminar, tipocue.cmdBuscar, tipocue.cmdNuevo, tipocue.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Abre ventana de Tipos de Cheque
    ''' </summary>
    Private Sub TipoDeChequeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TipoDeChequeToolStripMenuItem.Click
        ' TipoCheque follows the same maintenance pattern, keyed by "Tipo de Cheque".
        Dim tipoche As New TipoCheque
        ModuloCodigo = "Tipo de Cheque"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(tipoche)
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", tipoche.cmdAnterior, tipoche.cmdPrimero, tipoche.cmdSiguiente, tipoche.cmdUltimo, tipoche.cmdEliminar, tipoche.cmdBuscar, tipoche.cmdNuevo, tipoche.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Abre ventana de Tipos de Débito
    ''' </summary>
    Private Sub TipoDeDébitoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TipoDeDébitoToolStripMenuItem.Click
        ' TipoDebito uses the accented key "Tipo de Débito"; the button order in the call below
        ' matches the other maintenance handlers.
        Dim tipodeb As New TipoDebito
        ModuloCodigo = "Tipo de Débito"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(tipodeb)
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", tipodeb.cmdAnterior, tipodeb.cmdPrimero, tipodeb.cmdSiguiente, tipodeb.cmdUltimo, tipodeb.cmdEliminar, tipodeb.cmdBuscar, tipodeb.cmdNuevo, tipodeb.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Abre ventana de Cuenta Bancaria
    ''' </summary>
    Private Sub CuentaBancariaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CuentaBancariaToolStripMenuItem.Click
        ' CuentaBancaria is the bank account maintenance window, keyed by "Cuenta Bancaria".
        Dim cuenta As New CuentaBancaria
        ModuloCodigo = "Cuenta Bancaria"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(cuenta)
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", cuenta.cmdAnterior, cuenta.cmdPrimero, cuenta.cmdSiguiente, cuenta.cmdUltimo, cuenta.cmdEliminar, cuenta.cmdBuscar, cuenta.cmdNuevo, cuenta.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Abre ventana de Carga de Cheques
    ''' </summary>
    Private Sub ChequesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChequesToolStripMenuItem.Click
        ' The cheque entry window is the debitos class, but its key is "Carga Cheques", so
        ' permissions follow that string and not the class name.
        Dim cheques As New debitos
        ModuloCodigo = "Carga Cheques"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(cheques)
            ' If AbreForm found this window already open, the buttons passed here belong to the
            ' disposed new instance, not to the window on screen.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", cheques.cmdAnterior, cheques.cmdPrimero, cheques.cmdSiguiente, cheques.cmdUltimo, cheques.cmdEliminar, cheques.cmdBuscar, cheques.cmdNuevo, cheques.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

End Class
