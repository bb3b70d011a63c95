<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtIn = New System.Windows.Forms.TextBox()
        Me.TxtOut = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButInFile = New System.Windows.Forms.Button()
        Me.ButOutFile = New System.Windows.Forms.Button()
        Me.Convert = New System.Windows.Forms.Button()
        Me.TxtLog = New System.Windows.Forms.TextBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(130, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Input database (MDB file):"
        '
        'TxtIn
        '
        Me.TxtIn.Location = New System.Drawing.Point(36, 49)
        Me.TxtIn.Name = "TxtIn"
        Me.TxtIn.Size = New System.Drawing.Size(408, 20)
        Me.TxtIn.TabIndex = 1
        '
        'TxtOut
        '
        Me.TxtOut.Location = New System.Drawing.Point(38, 126)
        Me.TxtOut.Name = "TxtOut"
        Me.TxtOut.Size = New System.Drawing.Size(408, 20)
        Me.TxtOut.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 110)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Output File (HSD file):"
        '
        'ButInFile
        '
        Me.ButInFile.Location = New System.Drawing.Point(464, 45)
        Me.ButInFile.Name = "ButInFile"
        Me.ButInFile.Size = New System.Drawing.Size(75, 23)
        Me.ButInFile.TabIndex = 4
        Me.ButInFile.Text = "Select ..."
        Me.ButInFile.UseVisualStyleBackColor = True
        '
        'ButOutFile
        '
        Me.ButOutFile.Location = New System.Drawing.Point(464, 123)
        Me.ButOutFile.Name = "ButOutFile"
        Me.ButOutFile.Size = New System.Drawing.Size(75, 23)
        Me.ButOutFile.TabIndex = 5
        Me.ButOutFile.Text = "Select ..."
        Me.ButOutFile.UseVisualStyleBackColor = True
        '
        'Convert
        '
        Me.Convert.Location = New System.Drawing.Point(193, 170)
        Me.Convert.Name = "Convert"
        Me.Convert.Size = New System.Drawing.Size(75, 23)
        Me.Convert.TabIndex = 6
        Me.Convert.Text = "Convert..."
        Me.Convert.UseVisualStyleBackColor = True
        '
        'TxtLog
        '
        Me.TxtLog.Location = New System.Drawing.Point(12, 220)
        Me.TxtLog.Multiline = True
        Me.TxtLog.Name = "TxtLog"
        Me.TxtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxtLog.Size = New System.Drawing.Size(545, 152)
        Me.TxtLog.TabIndex = 7
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(464, 170)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 8
        Me.btnHelp.Text = "Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(569, 384)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.TxtLog)
        Me.Controls.Add(Me.Convert)
        Me.Controls.Add(Me.ButOutFile)
        Me.Controls.Add(Me.ButInFile)
        Me.Controls.Add(Me.TxtOut)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtIn)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "FenbeRex"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtIn As System.Windows.Forms.TextBox
    Friend WithEvents TxtOut As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButInFile As System.Windows.Forms.Button
    Friend WithEvents ButOutFile As System.Windows.Forms.Button
    Friend WithEvents Convert As System.Windows.Forms.Button
    Friend WithEvents TxtLog As System.Windows.Forms.TextBox
    Private WithEvents btnHelp As System.Windows.Forms.Button

End Class
