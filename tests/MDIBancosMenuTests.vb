Imports System.Windows.Forms
Imports Xunit

' MDIBancos' menu under Xvfb, as the signed-in user works it: an entry joined to its screen opens
' it (Archivos › Tablas › Tipo de Cuenta), and no entry opens its screen for a user without the
' right to its module; Bancos › Cambiar de Empresa closes the open screens and asks the sign-in
' again, here for company 88 (branch and user 2801, who has no module rights), whose session and
' labels follow.
Public Class MDIBancosMenuTests
    Inherits CierraMensajes
    Implements IDisposable

    ''' <summary>
    ''' Used only to run SQL against the test database; Insertar takes a batch of statements in one
    ''' string and returns a result that the setup asserts is True.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion
    ''' <summary>
    ''' The session as it stood before each test, restored by Terminar in the same index order, so
    ''' the two lists have to stay aligned; unlike InicioTests, Principal.MDI is not kept here.
    ''' </summary>
    Private ReadOnly sesion As Object() = {Principal.UsuCodigo, Principal.UsuDescripcion, Principal.UsuNivel, Principal.EmpCodigo, Principal.EmpDescripcion, Principal.SucCodigo, Principal.SucDescripcion, Principal.IpMaquina}

    Public Sub New()
        ' Limpiar runs before the inserts so that they start from no rows with these codes, even
        ' after a run that ended before Terminar.
        Limpiar()
        ' Company 88, its branch 2801 (no parent branch) and user 2801 at level 2 with the
        ' password that the change-of-company test types; no MODULOUSUARIO row is added, which is
        ' what leaves this user without module rights.
        Assert.True(f.Insertar("INSERT INTO EMPRESA (CODEMPRESA, NOMFANTASIA, DESEMPRESA) VALUES (88, 'EMPRESA 88', 'EMPRESA 88') " &
            "INSERT INTO SUCURSAL (CODSUCURSAL, CODEMPRESA, NUMSUCURSAL, DESSUCURSAL, CODSUCURSALPERTENECE) VALUES (2801, 88, '2801', 'SUCURSAL 2801', NULL) " &
            "INSERT INTO USUARIO (CODUSUARIO, CODEMPRESA, DESUSUARIO, PASSUSUARIO, NIVELCUENTA) VALUES (2801, 88, 'usuario2801', 'clave2801', 2)"))
        ' Signed in as admin in company 1.
        Principal.UsuCodigo = 1 : Principal.UsuDescripcion = "admin" : Principal.UsuNivel = 1
        Principal.EmpCodigo = 1 : Principal.EmpDescripcion = "EMPRESA PRINCIPAL"
        Principal.SucCodigo = 1 : Principal.SucDescripcion = "1 CASA CENTRAL"
    End Sub

    Private Sub Limpiar()
        ' Deletes in child-to-parent order: module rights and the user first, then the branch,
        ' then company 88, so no row referring to the company remains when it goes.
        f.Insertar("DELETE FROM MODULOUSUARIO WHERE CODUSUARIO = 2801 DELETE FROM USUARIO WHERE CODUSUARIO = 2801 DELETE FROM SUCURSAL WHERE CODSUCURSAL = 2801 DELETE FROM EMPRESA WHERE CODEMPRESA = 88")
    End Sub

    Private Sub Terminar() Implements IDisposable.Dispose
        ' Also removes the SELECT-only MODULOUSUARIO row that the query-only theory adds for user
        ' 2801.
        Limpiar()
        Principal.UsuCodigo = sesion(0) : Principal.UsuDescripcion = sesion(1) : Principal.UsuNivel = sesion(2)
        Principal.EmpCodigo = sesion(3) : Principal.EmpDescripcion = sesion(4)
        Principal.SucCodigo = sesion(5) : Principal.SucDescripcion = sesion(6) : Principal.IpMaquina = sesion(7)
        MyBase.Dispose()
    End Sub

    <Fact>
    Public Sub Tipo_de_Cuenta_abre_su_pantalla()
        Using ventana As New MDIBancos
            ventana.Show()
            ElegirEnElMenu(ventana, "TipoDeCuentaToolStripMenuItem")
            Assert.Empty(Mensajes)
            ' Assert.Single fails on zero or several children; IsType checks that the child is the
            ' TipoCuenta screen and returns it for the reference check below.
            Dim pantalla As TipoCuenta = Assert.IsType(Of TipoCuenta)(Assert.Single(ventana.MdiChildren))
            ' Chosen again, the open screen is brought forward, not opened twice.
            ElegirEnElMenu(ventana, "TipoDeCuentaToolStripMenuItem")
            ' Assert.Same compares references, so a screen closed and opened anew would keep the
            ' count at one but still fail here.
            Assert.Same(pantalla, Assert.Single(ventana.MdiChildren))
            ventana.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Each InlineData is one run as user 2801, who holds no MODULOUSUARIO row, so every listed
    ''' entry has to answer with exactly one "Acceso Denegado" and open no child.
    ''' </summary>
    <Theory>
    <InlineData("TipoDeCuentaToolStripMenuItem")>
    <InlineData("BancoToolStripMenuItem")>
    <InlineData("TipoDeCréditoToolStripMenuItem")>
    <InlineData("ChequeraToolStripMenuItem")>
    <InlineData("FormatoDeChequeToolStripMenuItem")>
    <InlineData("ConfiguraciónDelSistemaToolStripMenuItem")>
    <InlineData("DepósitosToolStripMenuItem")>
    Public Sub Un_usuario_sin_derecho_al_modulo_no_entra(ByVal entrada As String)
        ' Only the user code changes; the rest of the constructor's session, company 1 included,
        ' stays.
        Principal.UsuCodigo = 2801
        Using ventana As New MDIBancos
            ventana.Show()
            ElegirEnElMenu(ventana, entrada)
            Assert.Equal({"Acceso Denegado"}, Mensajes)
            Assert.Empty(ventana.MdiChildren)
            ventana.Close()
        End Using
    End Sub

    ' A user who may only look (SELECT) at the cheque (de)conciliation: the modal dialog opens
    ' without its Nuevo, Modificar and Eliminar buttons.
    <Theory>
    <InlineData("ConciliaciónDeChequesToolStripMenuItem", "ConciCheque", 8)>
    <InlineData("DesconciliacionDeChequesToolStripMenuItem", "DesConciCheque", 12)>
    Public Sub Un_usuario_que_solo_consulta_no_ve_Nuevo_Modificar_ni_Eliminar(ByVal entrada As String, ByVal pantalla As String, ByVal modulo As Integer)
        Principal.UsuCodigo = 2801
        ' Grants user 2801 only SELECT on the module code given (8 or 12), in company 1, the
        ' session's company; SELECT is bracketed because it is an SQL keyword.
        Assert.True(f.Insertar("INSERT INTO MODULOUSUARIO (CODUSUARIO, CODEMPRESA, CODMODULO, [SELECT]) VALUES (2801, 1, " & modulo & ", 1)"))
        Dim visibles As New List(Of String)
        Using ventana As New MDIBancos
            ventana.Show()
            ' The first lambda runs on the dialog that the entry opens, chosen by the third
            ' argument matching its type name; cmdBuscar is in the list so that the test shows the
            ' query button staying while the other three are hidden.
            Assert.Equal(1, Respondiendo(Of Form)(Sub(d) visibles.AddRange(From b In {"cmdNuevo", "cmdModificar", "cmdEliminar", "cmdBuscar"} Where Control(d, b).Visible),
                                                  Sub() ElegirEnElMenu(ventana, entrada), Function(d) d.GetType().Name = pantalla))
            ventana.Close()
        End Using
        ' The list keeps the order of the array in the query, so exactly one element means that
        ' only cmdBuscar was visible.
        Assert.Equal({"cmdBuscar"}, visibles)
    End Sub

    <Fact>
    Public Sub Cambiar_de_Empresa_cierra_las_pantallas_y_pasa_la_sesion_a_la_empresa_elegida()
        Using ventana As New MDIBancos
            ventana.Show()
            Assert.Equal("EMPRESA PRINCIPAL", Control(ventana, "lblEmpresa").Text)
            ' An MDI child is opened first so that there is a screen for the change of company to
            ' close.
            ElegirEnElMenu(ventana, "ConfiguraciónPCToolStripMenuItem")
            Dim pantalla As Form = Assert.Single(ventana.MdiChildren)

            Respondiendo(Of Inicio)(Sub(ingreso)
                                        ' The D suffix makes 88 a Decimal, so it is compared with
                                        ' the combo's values as a Decimal rather than as an
                                        ' Integer.
                                        Control(Of ComboBox)(ingreso, "cboEmpresa").SelectedValue = 88D
                                        Caja(ingreso, "txtUsuario").Text = "usuario2801"
                                        Caja(ingreso, "txtPassword").Text = "clave2801"
                                        Pulsar(ingreso, "cmdAceptar")
                                    End Sub,
                                    Sub() ElegirEnElMenu(ventana, "CambiarDeEmpresaToolStripMenuItem"))

            Assert.Empty(Mensajes)
            ' IsDisposed shows that the child was closed, not just hidden or detached from the MDI
            ' window.
            Assert.True(pantalla.IsDisposed)
            Assert.Empty(ventana.MdiChildren)
            Assert.Equal(88L, Principal.EmpCodigo)
            Assert.Equal(2801L, Principal.SucCodigo)
            Assert.Equal(2801L, Principal.UsuCodigo)
            Assert.Equal(2, Principal.UsuNivel)
            ' The branch label joins NUMSUCURSAL and DESSUCURSAL, '2801' and 'SUCURSAL 2801'
            ' giving "2801 SUCURSAL 2801", just as company 1 shows "1 CASA CENTRAL".
            Assert.Equal("EMPRESA 88 | 2801 SUCURSAL 2801 | usuario2801", Control(ventana, "lblEmpresa").Text & " | " & Control(ventana, "lblDatosSucursal").Text & " | " & Control(ventana, "lblUsuario").Text)
            ventana.Close()
        End Using
    End Sub
End Class
