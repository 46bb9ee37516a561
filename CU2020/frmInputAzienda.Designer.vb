<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputAzienda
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
        Me.lstvAziende = New System.Windows.Forms.ListView()
        Me.colCodice = New System.Windows.Forms.ColumnHeader()
        Me.colDenominazione = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'lstvAziende
        '
        Me.lstvAziende.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCodice, Me.colDenominazione})
        Me.lstvAziende.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstvAziende.FullRowSelect = True
        Me.lstvAziende.MultiSelect = False
        Me.lstvAziende.Name = "lstvAziende"
        Me.lstvAziende.TabIndex = 0
        Me.lstvAziende.View = System.Windows.Forms.View.Details
        '
        'colCodice
        '
        Me.colCodice.Text = "Codice"
        Me.colCodice.Width = 90
        '
        'colDenominazione
        '
        Me.colDenominazione.Text = "Denominazione"
        Me.colDenominazione.Width = 360
        '
        'frmInputAzienda
        '
        Me.ClientSize = New System.Drawing.Size(470, 300)
        Me.Controls.Add(Me.lstvAziende)
        Me.Name = "frmInputAzienda"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selezione azienda"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstvAziende As System.Windows.Forms.ListView
    Friend WithEvents colCodice As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDenominazione As System.Windows.Forms.ColumnHeader

End Class
