<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Coordinaat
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TXT_X = New System.Windows.Forms.TextBox()
        Me.TXT_Y = New System.Windows.Forms.TextBox()
        Me.TXT_Z = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BTN_PickCoordinate = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 99)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "XCoordinaat"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "YCoordinaat"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 154)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "ZCooridnaat"
        '
        'TXT_X
        '
        Me.TXT_X.Location = New System.Drawing.Point(102, 99)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(122, 20)
        Me.TXT_X.TabIndex = 3
        '
        'TXT_Y
        '
        Me.TXT_Y.Location = New System.Drawing.Point(102, 125)
        Me.TXT_Y.Name = "TXT_Y"
        Me.TXT_Y.Size = New System.Drawing.Size(122, 20)
        Me.TXT_Y.TabIndex = 4
        '
        'TXT_Z
        '
        Me.TXT_Z.Location = New System.Drawing.Point(102, 154)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(122, 20)
        Me.TXT_Z.TabIndex = 5
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(162, 205)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(62, 39)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Doorgaan"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'BTN_PickCoordinate
        '
        Me.BTN_PickCoordinate.Location = New System.Drawing.Point(59, 205)
        Me.BTN_PickCoordinate.Name = "BTN_PickCoordinate"
        Me.BTN_PickCoordinate.Size = New System.Drawing.Size(92, 39)
        Me.BTN_PickCoordinate.TabIndex = 7
        Me.BTN_PickCoordinate.Text = "Prik Punt"
        Me.BTN_PickCoordinate.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(284, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Het huidige GEF bestand bevat geen X, Y of Z coordinaat."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(286, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Gelieve deze hier aan te geven om verder te kunnen gaan "
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(161, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "met de analyse van het bestand!"
        '
        'FRM_Coordinaat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(308, 266)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.BTN_PickCoordinate)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TXT_Z)
        Me.Controls.Add(Me.TXT_Y)
        Me.Controls.Add(Me.TXT_X)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FRM_Coordinaat"
        Me.Text = "Cooridnaat van boring bepalen"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TXT_X As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Y As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Z As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BTN_PickCoordinate As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
