Imports System.Windows.Forms
Imports Xunit

' "Empresa": a company added, modified and deleted through the screen's buttons.
Public Class EmpresaTests
    ''' <summary>
    ''' A single Funcion.Funcion instance runs both the cleanup SQL and every database check that
    ''' reads back what the screen saved.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' Deletes every company whose trade name starts with EMPRESA 2601. Rows left by an earlier run
    ''' therefore cannot clash with the new insert or skew the next-code check, and a failed delete
    ''' fails the test.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM EMPRESA WHERE NOMFANTASIA LIKE 'EMPRESA 2601%'"))
    End Sub

    <Fact>
    Public Sub Una_empresa_agregada_modificada_y_eliminada()
        Limpiar()
        ' Principal's company and user codes are set before the form is built and shown, so the
        ' screen opens as company 1 and user 1.
        Principal.EmpCodigo = 1
        Principal.UsuCodigo = 1
        Dim ventana As New Empresa
        Try
            ventana.Show()
            Pulsar(ventana, "cmdNuevo")
            Control(ventana, "TextBox2").Text = "EMPRESA 2601"
            Control(ventana, "TextBox3").Text = "EMPRESA DOS MIL SEISCIENTOS UNO S.A."
            Control(ventana, "TextBox5").Text = "80002601-1"
            Control(ventana, "TextBox10").Text = "info@empresa2601.com.py"
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro guardado correctamente", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Dim codigo As String = f.ExecuteScalar("SELECT CODEMPRESA FROM EMPRESA WHERE NOMFANTASIA = 'EMPRESA 2601'")
            ' The new code must be the largest code among all other companies plus one. For
            ' example, if the other companies go up to 5, the saved company must get 6.
            Assert.Equal(CStr(CLng(f.ExecuteScalar("SELECT MAX(CODEMPRESA) FROM EMPRESA WHERE NOMFANTASIA <> 'EMPRESA 2601'")) + 1), codigo)
            Assert.Equal("EMPRESA DOS MIL SEISCIENTOS UNO S.A. 80002601-1 info@empresa2601.com.py", f.ExecuteScalar("SELECT RTRIM(DESEMPRESA) + ' ' + RTRIM(RUCCONTRIBUYENTE) + ' ' + RTRIM(EMAIL) FROM EMPRESA WHERE CODEMPRESA = " & codigo))
            ' The code shown in TextBox1 must match the database row. That same code is used below
            ' to check the modification and the delete.
            Assert.Equal(codigo, Control(ventana, "TextBox1").Text)

            Pulsar(ventana, "cmdModificar")
            Control(ventana, "TextBox8").Text = "AVDA. ESPAÑA 2601"
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Assert.Equal("EMPRESA 2601 AVDA. ESPAÑA 2601", f.ExecuteScalar("SELECT RTRIM(NOMFANTASIA) + ' ' + RTRIM(DIRECCION) FROM EMPRESA WHERE CODEMPRESA = " & codigo))

            ' The expected result is exactly one confirmation text, the question naming the trade
            ' name, which is answered yes before the delete goes ahead.
            Assert.Equal({"Esta seguro de eliminar la Empresa EMPRESA 2601?"}, ContestandoSi(Sub() Pulsar(ventana, "cmdEliminar")))
            Assert.Equal("Registro Eliminado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM EMPRESA WHERE CODEMPRESA = " & codigo))
            ' Company 1, under which the screen runs, must still exist after the delete.
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM EMPRESA WHERE CODEMPRESA = 1"))
        Finally
            ' Closing the screen and cleaning up run even when an assertion fails, so the next run
            ' finds no EMPRESA 2601 rows.
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
