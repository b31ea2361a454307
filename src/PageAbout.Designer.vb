<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PageAbout
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TextGUID = New System.Windows.Forms.TextBox
        Me.TextVersion = New System.Windows.Forms.TextBox
        Me.TextPort = New System.Windows.Forms.TextBox
        Me.TextProduct = New System.Windows.Forms.TextBox
        Me.LabelGUID = New System.Windows.Forms.Label
        Me.LabelVersion = New System.Windows.Forms.Label
        Me.LabelPort = New System.Windows.Forms.Label
        Me.LabelProduct = New System.Windows.Forms.Label
        Me.LabelVendor = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'TextGUID
        '
        Me.TextGUID.BackColor = System.Drawing.SystemColors.Window
        Me.TextGUID.Location = New System.Drawing.Point(99, 91)
        Me.TextGUID.Name = "TextGUID"
        Me.TextGUID.ReadOnly = True
        Me.TextGUID.Size = New System.Drawing.Size(208, 21)
        Me.TextGUID.TabIndex = 2
        '
        'TextVersion
        '
        Me.TextVersion.BackColor = System.Drawing.SystemColors.Window
        Me.TextVersion.Location = New System.Drawing.Point(99, 126)
        Me.TextVersion.Name = "TextVersion"
        Me.TextVersion.ReadOnly = True
        Me.TextVersion.Size = New System.Drawing.Size(208, 21)
        Me.TextVersion.TabIndex = 3
        '
        'TextPort
        '
        Me.TextPort.BackColor = System.Drawing.SystemColors.Window
        Me.TextPort.Location = New System.Drawing.Point(99, 161)
        Me.TextPort.Name = "TextPort"
        Me.TextPort.ReadOnly = True
        Me.TextPort.Size = New System.Drawing.Size(208, 21)
        Me.TextPort.TabIndex = 4
        '
        'TextProduct
        '
        Me.TextProduct.BackColor = System.Drawing.SystemColors.Window
        Me.TextProduct.Location = New System.Drawing.Point(99, 196)
        Me.TextProduct.Name = "TextProduct"
        Me.TextProduct.ReadOnly = True
        Me.TextProduct.Size = New System.Drawing.Size(208, 21)
        Me.TextProduct.TabIndex = 5
        '
        'LabelGUID
        '
        Me.LabelGUID.Location = New System.Drawing.Point(10, 91)
        Me.LabelGUID.Name = "LabelGUID"
        Me.LabelGUID.Size = New System.Drawing.Size(83, 22)
        Me.LabelGUID.TabIndex = 1
        Me.LabelGUID.Text = "Instance GUID"
        Me.LabelGUID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVersion
        '
        Me.LabelVersion.Location = New System.Drawing.Point(10, 126)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(83, 22)
        Me.LabelVersion.TabIndex = 1
        Me.LabelVersion.Text = "String Version"
        Me.LabelVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPort
        '
        Me.LabelPort.Location = New System.Drawing.Point(10, 161)
        Me.LabelPort.Name = "LabelPort"
        Me.LabelPort.Size = New System.Drawing.Size(83, 22)
        Me.LabelPort.TabIndex = 1
        Me.LabelPort.Text = "Port Name"
        Me.LabelPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelProduct
        '
        Me.LabelProduct.Location = New System.Drawing.Point(10, 196)
        Me.LabelProduct.Name = "LabelProduct"
        Me.LabelProduct.Size = New System.Drawing.Size(83, 22)
        Me.LabelProduct.TabIndex = 1
        Me.LabelProduct.Text = "Product Name"
        Me.LabelProduct.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVendor
        '
        Me.LabelVendor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelVendor.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVendor.Location = New System.Drawing.Point(59, 20)
        Me.LabelVendor.Name = "LabelVendor"
        Me.LabelVendor.Size = New System.Drawing.Size(202, 41)
        Me.LabelVendor.TabIndex = 1
        Me.LabelVendor.Text = "400-JYP62U Series Gamepad"
        Me.LabelVendor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PageAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelProduct)
        Me.Controls.Add(Me.LabelPort)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.LabelVendor)
        Me.Controls.Add(Me.LabelGUID)
        Me.Controls.Add(Me.TextProduct)
        Me.Controls.Add(Me.TextPort)
        Me.Controls.Add(Me.TextVersion)
        Me.Controls.Add(Me.TextGUID)
        Me.Name = "PageAbout"
        Me.Size = New System.Drawing.Size(320, 240)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextGUID As System.Windows.Forms.TextBox
    Friend WithEvents TextVersion As System.Windows.Forms.TextBox
    Friend WithEvents TextPort As System.Windows.Forms.TextBox
    Friend WithEvents TextProduct As System.Windows.Forms.TextBox
    Friend WithEvents LabelGUID As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelPort As System.Windows.Forms.Label
    Friend WithEvents LabelProduct As System.Windows.Forms.Label
    Friend WithEvents LabelVendor As System.Windows.Forms.Label

End Class
