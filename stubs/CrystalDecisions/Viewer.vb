' Stand-in for Crystal Reports' viewer control, CrystalDecisions.Windows.Forms.CrystalReportViewer
' (not served by any registry here). A plain stand-in: it shows the report's title and the tables
' of the DataSet the program gave the report (Cabecera, Detalle, ...), one tab and grid per table,
' with the columns that hold no value left out. DisplayGroupTree shows a list of those tables at
' the left; choosing one opens its tab.

Namespace CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Private fuente As Object
        Private conArbol As Boolean = True
        Private titulo As New System.Windows.Forms.Label()
        Private pestanas As New System.Windows.Forms.TabControl()
        Private WithEvents arbol As New System.Windows.Forms.TreeView()

        Public Sub New()
            MyBase.New()
            titulo.Dock = System.Windows.Forms.DockStyle.Top
            titulo.Height = 28
            titulo.Font = New System.Drawing.Font(Font.FontFamily, 11, System.Drawing.FontStyle.Bold)
            titulo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            arbol.Dock = System.Windows.Forms.DockStyle.Left
            arbol.Width = 160
            arbol.HideSelection = False
            pestanas.Dock = System.Windows.Forms.DockStyle.Fill
            Controls.Add(pestanas)
            Controls.Add(arbol)
            Controls.Add(titulo)
        End Sub

        ' A ReportDocument (or an ICachedReport, whose report is created).
        Public Property ReportSource() As Object
            Get
                Return fuente
            End Get
            Set(ByVal value As Object)
                fuente = value
                Mostrar()
            End Set
        End Property

        Public Property DisplayGroupTree() As Boolean
            Get
                Return conArbol
            End Get
            Set(ByVal value As Boolean)
                conArbol = value
                arbol.Visible = value
            End Set
        End Property

        Private Sub Mostrar()
            pestanas.TabPages.Clear()
            arbol.Nodes.Clear()
            titulo.Text = ""
            Dim informe As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
            If TypeOf fuente Is CrystalDecisions.CrystalReports.Engine.ReportDocument Then
                informe = DirectCast(fuente, CrystalDecisions.CrystalReports.Engine.ReportDocument)
            ElseIf TypeOf fuente Is CrystalDecisions.ReportSource.ICachedReport Then
                informe = DirectCast(fuente, CrystalDecisions.ReportSource.ICachedReport).CreateReport()
            End If
            If informe Is Nothing Then Return
            titulo.Text = informe.Titulo
            If informe.Datos Is Nothing Then Return
            For Each tabla As DataTable In informe.Datos.Tables
                Dim grilla As New System.Windows.Forms.DataGridView()
                grilla.Dock = System.Windows.Forms.DockStyle.Fill
                grilla.ReadOnly = True
                grilla.AllowUserToAddRows = False
                grilla.AllowUserToDeleteRows = False
                grilla.DataSource = ColumnasConValor(tabla)
                Dim pagina As New System.Windows.Forms.TabPage(tabla.TableName & " (" & tabla.Rows.Count & ")")
                pagina.Controls.Add(grilla)
                pestanas.TabPages.Add(pagina)
                arbol.Nodes.Add(pagina.Text).Tag = pagina
            Next
        End Sub

        ' A copy of the table without the columns that are empty in every row.
        Private Shared Function ColumnasConValor(ByVal tabla As DataTable) As DataTable
            Dim copia As DataTable = tabla.Copy()
            For Each columna As DataColumn In tabla.Columns
                Dim vacia As Boolean = True
                For Each fila As DataRow In tabla.Rows
                    If Not IsDBNull(fila(columna)) AndAlso Convert.ToString(fila(columna)) <> "" Then
                        vacia = False
                        Exit For
                    End If
                Next
                If vacia AndAlso tabla.Rows.Count > 0 AndAlso copia.Columns.CanRemove(copia.Columns(columna.ColumnName)) Then copia.Columns.Remove(columna.ColumnName)
            Next
            Return copia
        End Function

        Private Sub arbol_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles arbol.AfterSelect
            If TypeOf e.Node.Tag Is System.Windows.Forms.TabPage Then pestanas.SelectedTab = DirectCast(e.Node.Tag, System.Windows.Forms.TabPage)
        End Sub
    End Class

End Namespace
