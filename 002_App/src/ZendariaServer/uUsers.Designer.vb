Namespace ZendariaServer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uUsers
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uUsers))
        Me.Label6 = New System.Windows.Forms.Label
        Me.lv_Users = New System.Windows.Forms.ListView
        Me.Col_STT = New System.Windows.Forms.ColumnHeader
        Me.Col_Username = New System.Windows.Forms.ColumnHeader
        Me.Col_FullName = New System.Windows.Forms.ColumnHeader
        Me.Col_GhiChu = New System.Windows.Forms.ColumnHeader
        Me.Col_UserID = New System.Windows.Forms.ColumnHeader
        Me.cmd_Add = New System.Windows.Forms.Button
        Me.cmd_Edit = New System.Windows.Forms.Button
        Me.cmd_Remove = New System.Windows.Forms.Button
        Me.cmd_Refresh = New System.Windows.Forms.Button
        Me.cmd_NhatKyKetNoi = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(7, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 14)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Danh sách users"
        '
        'lv_Users
        '
        Me.lv_Users.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Col_STT, Me.Col_Username, Me.Col_FullName, Me.Col_GhiChu, Me.Col_UserID})
        Me.lv_Users.Font = New System.Drawing.Font("Times New Roman", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lv_Users.FullRowSelect = True
        Me.lv_Users.GridLines = True
        Me.lv_Users.Location = New System.Drawing.Point(7, 32)
        Me.lv_Users.Name = "lv_Users"
        Me.lv_Users.Size = New System.Drawing.Size(595, 264)
        Me.lv_Users.TabIndex = 19
        Me.lv_Users.UseCompatibleStateImageBehavior = False
        Me.lv_Users.View = System.Windows.Forms.View.Details
        '
        'Col_STT
        '
        Me.Col_STT.Text = "STT"
        Me.Col_STT.Width = 39
        '
        'Col_Username
        '
        Me.Col_Username.Text = "User Name"
        Me.Col_Username.Width = 86
        '
        'Col_FullName
        '
        Me.Col_FullName.Text = "Họ tên"
        Me.Col_FullName.Width = 163
        '
        'Col_GhiChu
        '
        Me.Col_GhiChu.Text = "Diễn giải"
        Me.Col_GhiChu.Width = 272
        '
        'Col_UserID
        '
        Me.Col_UserID.Text = "ID"
        Me.Col_UserID.Width = 0
        '
        'cmd_Add
        '
        Me.cmd_Add.Location = New System.Drawing.Point(7, 302)
        Me.cmd_Add.Name = "cmd_Add"
        Me.cmd_Add.Size = New System.Drawing.Size(73, 23)
        Me.cmd_Add.TabIndex = 20
        Me.cmd_Add.Text = "Thêm mới"
        Me.cmd_Add.UseVisualStyleBackColor = True
        '
        'cmd_Edit
        '
        Me.cmd_Edit.Enabled = False
        Me.cmd_Edit.Location = New System.Drawing.Point(84, 302)
        Me.cmd_Edit.Name = "cmd_Edit"
        Me.cmd_Edit.Size = New System.Drawing.Size(73, 23)
        Me.cmd_Edit.TabIndex = 21
        Me.cmd_Edit.Text = "Chỉnh sửa"
        Me.cmd_Edit.UseVisualStyleBackColor = True
        '
        'cmd_Remove
        '
        Me.cmd_Remove.Enabled = False
        Me.cmd_Remove.Location = New System.Drawing.Point(524, 302)
        Me.cmd_Remove.Name = "cmd_Remove"
        Me.cmd_Remove.Size = New System.Drawing.Size(73, 23)
        Me.cmd_Remove.TabIndex = 23
        Me.cmd_Remove.Text = "Xóa"
        Me.cmd_Remove.UseVisualStyleBackColor = True
        '
        'cmd_Refresh
        '
        Me.cmd_Refresh.Image = CType(resources.GetObject("cmd_Refresh.Image"), System.Drawing.Image)
        Me.cmd_Refresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmd_Refresh.Location = New System.Drawing.Point(529, 6)
        Me.cmd_Refresh.Name = "cmd_Refresh"
        Me.cmd_Refresh.Size = New System.Drawing.Size(74, 25)
        Me.cmd_Refresh.TabIndex = 24
        Me.cmd_Refresh.Text = "Làm mới"
        Me.cmd_Refresh.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmd_Refresh.UseVisualStyleBackColor = True
        '
        'cmd_NhatKyKetNoi
        '
        Me.cmd_NhatKyKetNoi.Enabled = False
        Me.cmd_NhatKyKetNoi.Location = New System.Drawing.Point(173, 302)
        Me.cmd_NhatKyKetNoi.Name = "cmd_NhatKyKetNoi"
        Me.cmd_NhatKyKetNoi.Size = New System.Drawing.Size(133, 23)
        Me.cmd_NhatKyKetNoi.TabIndex = 25
        Me.cmd_NhatKyKetNoi.Text = "Nhật ký kết nối"
        Me.cmd_NhatKyKetNoi.UseVisualStyleBackColor = True
        '
        'uUsers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmd_NhatKyKetNoi)
        Me.Controls.Add(Me.cmd_Refresh)
        Me.Controls.Add(Me.cmd_Remove)
        Me.Controls.Add(Me.cmd_Edit)
        Me.Controls.Add(Me.cmd_Add)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lv_Users)
        Me.Name = "uUsers"
        Me.Size = New System.Drawing.Size(612, 363)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lv_Users As System.Windows.Forms.ListView
    Friend WithEvents Col_STT As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_Username As System.Windows.Forms.ColumnHeader
    Friend WithEvents Col_GhiChu As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmd_Add As System.Windows.Forms.Button
    Friend WithEvents cmd_Edit As System.Windows.Forms.Button
    Friend WithEvents cmd_Remove As System.Windows.Forms.Button
    Friend WithEvents Col_FullName As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmd_Refresh As System.Windows.Forms.Button
    Friend WithEvents Col_UserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmd_NhatKyKetNoi As System.Windows.Forms.Button

End Class
End Namespace
