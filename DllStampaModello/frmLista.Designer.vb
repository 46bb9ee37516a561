<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLista
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstvLista = New System.Windows.Forms.ListView()
        Me.colFile = New System.Windows.Forms.ColumnHeader()
        Me.colNumero = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'lstvLista
        '
        Me.lstvLista.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFile, Me.colNumero})
        Me.lstvLista.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstvLista.Name = "lstvLista"
        Me.lstvLista.TabIndex = 0
        Me.lstvLista.View = System.Windows.Forms.View.Details
        '
        'colFile
        '
        Me.colFile.Text = "File"
        Me.colFile.Width = 380
        '
        'colNumero
        '
        Me.colNumero.Text = "Numero"
        '
        'frmLista
        '
        Me.ClientSize = New System.Drawing.Size(460, 300)
        Me.Controls.Add(Me.lstvLista)
        Me.Name = "frmLista"
        Me.Text = "Pagine"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstvLista As System.Windows.Forms.ListView
    Friend WithEvents colFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents colNumero As System.Windows.Forms.ColumnHeader

End Class
