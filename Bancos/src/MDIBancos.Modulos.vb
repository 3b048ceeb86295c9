Partial Public Class MDIBancos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The module keys that the menu handlers pass as ModuloCodigo, each at the position of its
    ''' CODMODULO less one (1 ActualizaCheDif ... 40 Depósitos, as the first rows in
    ''' Bancos.sql number them).
    ''' </summary>
    Private Shared ReadOnly ModulosDelMenu() As String = { _
        "ActualizaCheDif", "Anular Cheque", "Billetes", "ChequesEmitidos", "ChequesEmitidosC", _
        "ChequesEmitidosXProveedor", "Conciliación de Depósitos", "Conciliación de Débitos", _
        "DepositoFechaVenta", "DepositosRealizados", "Desconciliación de Depósitos", _
        "Desconciliación de Débitos", "Desglose de Billetes", "Empresa", "Listado de Cheques Anulados", _
        "Madre", "Moneda", "Pc", "RangoConcBancaria", "RangoConciBancaria", "RangoDistriCheques", _
        "RangoExtractoCuentas", "RangoImpreCheque", "RangoLIbroBancos", "RangoMaestroCuentas", _
        "RangoNoConcBancaria", "RangoObliPendientes", "ResumenDepositosRealizados", "Tipo de Comprobante", _
        "Tipo de Cuenta", "Tipo de Cheque", "Tipo de Débito", "Cuenta Bancaria", "Carga Cheques", _
        "Banco", "Tipo de Crédito", "Chequera", "Formato de Cheque", "Configuración del Sistema", "Depósitos"}

    ''' <summary>
    ''' Bancos › Módulos: makes sure that this system (NumSistemas) is in SISTEMAS for the company
    ''' and that every module key of the menu is in MODULOS under it, for the user, adding what is
    ''' missing; then says what it did.
    ''' </summary>
    Public Sub VerificarModulos()
        If Not sentFuncion.SistemasExiste(NumSistemas, EmpCodigo) Then
            sentFuncion.InsertarSistemas(UsuCodigo, EmpCodigo, NumSistemas, NumSistemas)
        End If
        Dim codigo_sistema As Long = sentFuncion.Validar_Tabla("CODSISTEMAS", "SISTEMAS", "NUMSISTEMAS", NumSistemas, EmpCodigo)
        If codigo_sistema = 0 Then
            Mensaje("No se pudo registrar el sistema " & NumSistemas, WinPopup1)
            Exit Sub
        End If
        Dim agregados As Integer = 0
        Dim fallidos As String = ""
        For i As Integer = 0 To ModulosDelMenu.Length - 1
            If Not sentFuncion.ModulosExiste(i + 1, codigo_sistema, UsuCodigo) Then
                If sentFuncion.InsertarModulo(i + 1, codigo_sistema, ModulosDelMenu(i), UsuCodigo) Then
                    agregados += 1
                Else
                    fallidos = fallidos & vbCrLf & ModulosDelMenu(i)
                End If
            End If
        Next
        If fallidos = "" Then
            Mensaje("Módulos verificados: " & agregados & " agregados", WinPopup1)
        Else
            Mensaje("No se pudieron registrar los módulos:" & fallidos, WinPopup1)
        End If
    End Sub

End Class
