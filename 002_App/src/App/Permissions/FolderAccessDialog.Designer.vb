Namespace App.Permissions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderAccessDialog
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
        Me.components = New System.ComponentModel.Container()
        Me.cmd_OK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmd_SelectPath = New System.Windows.Forms.Button
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.Label2 = New System.Windows.Forms.Label
        Me.txt_Path = New System.Windows.Forms.TextBox
        Me.cmd_Cancel = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Col_UserID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Username = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_FullName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Read = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Col_Write = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Col_CreateFolder = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Col_RemoveFolder = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Panel1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmd_OK
        '
        Me.cmd_OK.Location = New System.Drawing.Point(462, 293)
        Me.cmd_OK.Name = "cmd_OK"
        Me.cmd_OK.Size = New System.Drawing.Size(85, 23)
        Me.cmd_OK.TabIndex = 0
        Me.cmd_OK.Text = "OK"
        Me.cmd_OK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 14)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Save Folder:"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.cmd_SelectPath)
        Me.Panel1.Controls.Add(Me.DataGridView1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txt_Path)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(7, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(621, 278)
        Me.Panel1.TabIndex = 2
        '
        'cmd_SelectPath
        '
        Me.cmd_SelectPath.Location = New System.Drawing.Point(572, 13)
        Me.cmd_SelectPath.Name = "cmd_SelectPath"
        Me.cmd_SelectPath.Size = New System.Drawing.Size(38, 23)
        Me.cmd_SelectPath.TabIndex = 4
        Me.cmd_SelectPath.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmd_SelectPath, "Open folder browser")
        Me.cmd_SelectPath.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_UserID, Me.Col_Username, Me.Col_FullName, Me.Col_Read, Me.Col_Write, Me.Col_CreateFolder, Me.Col_RemoveFolder})
        Me.DataGridView1.Location = New System.Drawing.Point(10, 63)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(600, 197)
        Me.DataGridView1.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 14)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "User Privileges"
        '
        'txt_Path
        '
        Me.txt_Path.Location = New System.Drawing.Point(87, 14)
        Me.txt_Path.Name = "txt_Path"
        Me.txt_Path.Size = New System.Drawing.Size(479, 22)
        Me.txt_Path.TabIndex = 0
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_Cancel.Location = New System.Drawing.Point(553, 293)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(65, 23)
        Me.cmd_Cancel.TabIndex = 3
        Me.cmd_Cancel.Text = "Cancel"
        Me.cmd_Cancel.UseVisualStyleBackColor = True
        '
        'Col_UserID
        '
        Me.Col_UserID.HeaderText = "UserID"
        Me.Col_UserID.Name = "Col_UserID"
        Me.Col_UserID.ReadOnly = True
        Me.Col_UserID.Visible = False
        '
        'Col_Username
        '
        Me.Col_Username.HeaderText = "Username"
        Me.Col_Username.Name = "Col_Username"
        Me.Col_Username.ReadOnly = True
        Me.Col_Username.Width = 90
        '
        'Col_FullName
        '
        Me.Col_FullName.HeaderText = "User FullName"
        Me.Col_FullName.Name = "Col_FullName"
        Me.Col_FullName.ReadOnly = True
        Me.Col_FullName.Width = 150
        '
        'Col_Read
        '
        Me.Col_Read.HeaderText = "Read"
        Me.Col_Read.Name = "Col_Read"
        Me.Col_Read.Width = 50
        '
        'Col_Write
        '
        Me.Col_Write.HeaderText = "Write"
        Me.Col_Write.Name = "Col_Write"
        Me.Col_Write.Width = 50
        '
        'Col_CreateFolder
        '
        Me.Col_CreateFolder.HeaderText = "Create Folder"
        Me.Col_CreateFolder.Name = "Col_CreateFolder"
        Me.Col_CreateFolder.Width = 90
        '
        'Col_RemoveFolder
        '
        Me.Col_RemoveFolder.HeaderText = "Remove Folder && File"
        Me.Col_RemoveFolder.Name = "Col_RemoveFolder"
        Me.Col_RemoveFolder.Width = 140
        '
        'FolderAccessDialog
        '
        Me.AcceptButton = Me.cmd_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmd_Cancel
        Me.ClientSize = New System.Drawing.Size(636, 325)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmd_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FolderAccessDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Folder"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmd_OK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txt_Path As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmd_SelectPath As System.Windows.Forms.Button
    Friend WithEvents cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Col_UserID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Username As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_FullName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Read As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_Write As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_CreateFolder As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_RemoveFolder As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
End Namespace
