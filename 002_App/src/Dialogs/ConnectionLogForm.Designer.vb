Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectionLogForm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lv_Logs = New System.Windows.Forms.ListView()
        Me.Col_LogTime = New System.Windows.Forms.ColumnHeader()
        Me.Col_Description = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'lv_Logs
        '
        Me.lv_Logs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Col_LogTime, Me.Col_Description})
        Me.lv_Logs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv_Logs.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lv_Logs.FullRowSelect = True
        Me.lv_Logs.GridLines = True
        Me.lv_Logs.Name = "lv_Logs"
        Me.lv_Logs.TabIndex = 0
        Me.lv_Logs.UseCompatibleStateImageBehavior = False
        Me.lv_Logs.View = System.Windows.Forms.View.Details
        '
        'Col_LogTime
        '
        Me.Col_LogTime.Text = "Thời gian"
        Me.Col_LogTime.Width = 140
        '
        'Col_Description
        '
        Me.Col_Description.Text = "Diễn giải"
        Me.Col_Description.Width = 272
        '
        'ConnectionLogForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 300)
        Me.Controls.Add(Me.lv_Logs)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConnectionLogForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lv_Logs As System.Windows.Forms.ListView
    Friend WithEvents Col_LogTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_Description As System.Windows.Forms.ColumnHeader
End Class
End Namespace
