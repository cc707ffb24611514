Partial Public Class Base64
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tBox_Encoded As System.Windows.Forms.TextBox
    Friend WithEvents btn_FromBase64 As System.Windows.Forms.Button
    Friend WithEvents btn_ToBase64 As System.Windows.Forms.Button
    Friend WithEvents dd_Encoding As System.Windows.Forms.ComboBox
    Friend WithEvents tBox_Clear As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn_ClearClear As System.Windows.Forms.Button
    Friend WithEvents btn_ClearEncoded As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Base64))
        Me.tBox_Encoded = New System.Windows.Forms.TextBox()
        Me.tBox_Clear = New System.Windows.Forms.TextBox()
        Me.btn_FromBase64 = New System.Windows.Forms.Button()
        Me.dd_Encoding = New System.Windows.Forms.ComboBox()
        Me.btn_ToBase64 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btn_ClearClear = New System.Windows.Forms.Button()
        Me.btn_ClearEncoded = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tBox_Encoded
        '
        Me.tBox_Encoded.Location = New System.Drawing.Point(24, 248)
        Me.tBox_Encoded.Multiline = True
        Me.tBox_Encoded.Name = "tBox_Encoded"
        Me.tBox_Encoded.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tBox_Encoded.Size = New System.Drawing.Size(552, 168)
        Me.tBox_Encoded.TabIndex = 5
        Me.tBox_Encoded.Text = ""
        '
        'tBox_Clear
        '
        Me.tBox_Clear.Location = New System.Drawing.Point(24, 24)
        Me.tBox_Clear.Multiline = True
        Me.tBox_Clear.Name = "tBox_Clear"
        Me.tBox_Clear.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tBox_Clear.Size = New System.Drawing.Size(552, 168)
        Me.tBox_Clear.TabIndex = 1
        Me.tBox_Clear.Text = ""
        '
        'btn_FromBase64
        '
        Me.btn_FromBase64.BackColor = System.Drawing.Color.MediumAquamarine
        Me.btn_FromBase64.Location = New System.Drawing.Point(384, 200)
        Me.btn_FromBase64.Name = "btn_FromBase64"
        Me.btn_FromBase64.Size = New System.Drawing.Size(192, 30)
        Me.btn_FromBase64.TabIndex = 4
        Me.btn_FromBase64.Text = "From Base64"
        '
        'dd_Encoding
        '
        Me.dd_Encoding.Location = New System.Drawing.Point(24, 205)
        Me.dd_Encoding.Name = "dd_Encoding"
        Me.dd_Encoding.Size = New System.Drawing.Size(144, 21)
        Me.dd_Encoding.TabIndex = 2
        '
        'btn_ToBase64
        '
        Me.btn_ToBase64.BackColor = System.Drawing.SystemColors.HotTrack
        Me.btn_ToBase64.Location = New System.Drawing.Point(176, 200)
        Me.btn_ToBase64.Name = "btn_ToBase64"
        Me.btn_ToBase64.Size = New System.Drawing.Size(192, 30)
        Me.btn_ToBase64.TabIndex = 3
        Me.btn_ToBase64.Text = "To Base64"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Clear text"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 232)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Base 64 encoded"
        '
        'btn_ClearClear
        '
        Me.btn_ClearClear.BackColor = System.Drawing.Color.RosyBrown
        Me.btn_ClearClear.Cursor = System.Windows.Forms.Cursors.No
        Me.btn_ClearClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ClearClear.ForeColor = System.Drawing.Color.Maroon
        Me.btn_ClearClear.Location = New System.Drawing.Point(580, 25)
        Me.btn_ClearClear.Name = "btn_ClearClear"
        Me.btn_ClearClear.Size = New System.Drawing.Size(20, 170)
        Me.btn_ClearClear.TabIndex = 7
        Me.btn_ClearClear.Text = "CLEAR"
        '
        'btn_ClearEncoded
        '
        Me.btn_ClearEncoded.BackColor = System.Drawing.Color.RosyBrown
        Me.btn_ClearEncoded.Cursor = System.Windows.Forms.Cursors.No
        Me.btn_ClearEncoded.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ClearEncoded.ForeColor = System.Drawing.Color.Maroon
        Me.btn_ClearEncoded.Location = New System.Drawing.Point(580, 250)
        Me.btn_ClearEncoded.Name = "btn_ClearEncoded"
        Me.btn_ClearEncoded.Size = New System.Drawing.Size(20, 170)
        Me.btn_ClearEncoded.TabIndex = 8
        Me.btn_ClearEncoded.Text = "CLEAR"
        '
        'Base64
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(627, 446)
        Me.Controls.Add(Me.btn_ClearEncoded)
        Me.Controls.Add(Me.btn_ClearClear)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn_ToBase64)
        Me.Controls.Add(Me.dd_Encoding)
        Me.Controls.Add(Me.btn_FromBase64)
        Me.Controls.Add(Me.tBox_Clear)
        Me.Controls.Add(Me.tBox_Encoded)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Base64"
        Me.Text = "Base64"
        Me.ResumeLayout(False)

    End Sub

End Class
