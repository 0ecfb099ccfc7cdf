<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCCorridroGapFiller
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.CBO_Corridor = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TXT_InsertValue = New System.Windows.Forms.TextBox
        Me.BTN_Add = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select a Corridor"
        '
        'CBO_Corridor
        '
        Me.CBO_Corridor.FormattingEnabled = True
        Me.CBO_Corridor.Location = New System.Drawing.Point(21, 63)
        Me.CBO_Corridor.Name = "CBO_Corridor"
        Me.CBO_Corridor.Size = New System.Drawing.Size(273, 21)
        Me.CBO_Corridor.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 101)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(276, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Give a distance form the start to insert the extra Assembly"
        '
        'TXT_InsertValue
        '
        Me.TXT_InsertValue.Location = New System.Drawing.Point(21, 127)
        Me.TXT_InsertValue.Name = "TXT_InsertValue"
        Me.TXT_InsertValue.Size = New System.Drawing.Size(273, 20)
        Me.TXT_InsertValue.TabIndex = 3
        '
        'BTN_Add
        '
        Me.BTN_Add.Location = New System.Drawing.Point(21, 166)
        Me.BTN_Add.Name = "BTN_Add"
        Me.BTN_Add.Size = New System.Drawing.Size(273, 23)
        Me.BTN_Add.TabIndex = 4
        Me.BTN_Add.Text = "Add Assemblies"
        Me.BTN_Add.UseVisualStyleBackColor = True
        '
        'UCXtraAssemblies
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BTN_Add)
        Me.Controls.Add(Me.TXT_InsertValue)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CBO_Corridor)
        Me.Controls.Add(Me.Label1)
        Me.Name = "UCXtraAssemblies"
        Me.Size = New System.Drawing.Size(332, 230)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CBO_Corridor As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TXT_InsertValue As System.Windows.Forms.TextBox
    Friend WithEvents BTN_Add As System.Windows.Forms.Button

End Class
