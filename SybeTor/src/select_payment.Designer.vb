Namespace SybeTor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class select_payment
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(select_payment))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Paypal_Button = New Paypal_button.Paypal_Button()
        Me.Liberty_Button = New Liberty_reserve_button.Liberty_Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 19)
        Me.Label1.TabIndex = 0
        '
        'Paypal_Button
        '
        Me.Paypal_Button.BackColor = System.Drawing.Color.Transparent
        Me.Paypal_Button.BackgroundImage = CType(resources.GetObject("Paypal_Button.BackgroundImage"), System.Drawing.Image)
        Me.Paypal_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Paypal_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.Paypal_Button.FlatAppearance.BorderSize = 0
        Me.Paypal_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Paypal_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Paypal_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Paypal_Button.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Paypal_Button.Location = New System.Drawing.Point(63, 53)
        Me.Paypal_Button.Name = "Paypal_Button"
        Me.Paypal_Button.Size = New System.Drawing.Size(223, 101)
        Me.Paypal_Button.TabIndex = 3
        Me.Paypal_Button.UseVisualStyleBackColor = False
        '
        'Liberty_Button
        '
        Me.Liberty_Button.BackColor = System.Drawing.Color.Transparent
        Me.Liberty_Button.BackgroundImage = CType(resources.GetObject("Liberty_Button.BackgroundImage"), System.Drawing.Image)
        Me.Liberty_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Liberty_Button.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.Liberty_Button.FlatAppearance.BorderSize = 0
        Me.Liberty_Button.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Liberty_Button.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Liberty_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Liberty_Button.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Liberty_Button.Location = New System.Drawing.Point(63, 183)
        Me.Liberty_Button.Name = "Liberty_Button"
        Me.Liberty_Button.Size = New System.Drawing.Size(223, 101)
        Me.Liberty_Button.TabIndex = 4
        Me.Liberty_Button.UseVisualStyleBackColor = False
        '
        'select_payment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(349, 329)
        Me.Controls.Add(Me.Liberty_Button)
        Me.Controls.Add(Me.Paypal_Button)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "select_payment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SybeTor - Payment Gateway"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Paypal_Button As Paypal_button.Paypal_Button
    Friend WithEvents Liberty_Button As Liberty_reserve_button.Liberty_Button
End Class
End Namespace
