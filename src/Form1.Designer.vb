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
        Me.components = New System.ComponentModel.Container()
        Me.bnInit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bnCapture = New System.Windows.Forms.Button()
        Me.bnStop = New System.Windows.Forms.Button()
        Me.bnSaveLaw = New System.Windows.Forms.Button()
        Me.bnShutdown = New System.Windows.Forms.Button()
        Me.bnClose = New System.Windows.Forms.Button()
        Me.lbModel = New System.Windows.Forms.Label()
        Me.panelWaveform = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'bnInit
        '
        Me.bnInit.Location = New System.Drawing.Point(12, 85)
        Me.bnInit.Name = "bnInit"
        Me.bnInit.Size = New System.Drawing.Size(98, 23)
        Me.bnInit.TabIndex = 0
        Me.bnInit.Text = "Initialize"
        Me.bnInit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "LA Model"
        '
        'bnCapture
        '
        Me.bnCapture.Location = New System.Drawing.Point(12, 130)
        Me.bnCapture.Name = "bnCapture"
        Me.bnCapture.Size = New System.Drawing.Size(98, 23)
        Me.bnCapture.TabIndex = 2
        Me.bnCapture.Text = "Capture"
        Me.bnCapture.UseVisualStyleBackColor = True
        '
        'bnStop
        '
        Me.bnStop.Location = New System.Drawing.Point(12, 175)
        Me.bnStop.Name = "bnStop"
        Me.bnStop.Size = New System.Drawing.Size(98, 23)
        Me.bnStop.TabIndex = 2
        Me.bnStop.Text = "Stop"
        Me.bnStop.UseVisualStyleBackColor = True
        '
        'bnSaveLaw
        '
        Me.bnSaveLaw.Location = New System.Drawing.Point(12, 220)
        Me.bnSaveLaw.Name = "bnSaveLaw"
        Me.bnSaveLaw.Size = New System.Drawing.Size(98, 23)
        Me.bnSaveLaw.TabIndex = 2
        Me.bnSaveLaw.Text = "Save Law File"
        Me.bnSaveLaw.UseVisualStyleBackColor = True
        '
        'bnShutdown
        '
        Me.bnShutdown.Location = New System.Drawing.Point(12, 364)
        Me.bnShutdown.Name = "bnShutdown"
        Me.bnShutdown.Size = New System.Drawing.Size(98, 23)
        Me.bnShutdown.TabIndex = 2
        Me.bnShutdown.Text = "Shutdown"
        Me.bnShutdown.UseVisualStyleBackColor = True
        '
        'bnClose
        '
        Me.bnClose.Location = New System.Drawing.Point(12, 393)
        Me.bnClose.Name = "bnClose"
        Me.bnClose.Size = New System.Drawing.Size(98, 23)
        Me.bnClose.TabIndex = 2
        Me.bnClose.Text = "Close"
        Me.bnClose.UseVisualStyleBackColor = True
        '
        'lbModel
        '
        Me.lbModel.AutoSize = True
        Me.lbModel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbModel.Location = New System.Drawing.Point(15, 46)
        Me.lbModel.Name = "lbModel"
        Me.lbModel.Size = New System.Drawing.Size(43, 17)
        Me.lbModel.TabIndex = 3
        Me.lbModel.Text = "Demo"
        '
        'panelWaveform
        '
        Me.panelWaveform.Location = New System.Drawing.Point(137, 9)
        Me.panelWaveform.Name = "panelWaveform"
        Me.panelWaveform.Size = New System.Drawing.Size(518, 407)
        Me.panelWaveform.TabIndex = 4
        Me.panelWaveform.Visible = False
        '
        'Timer1
        '
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(667, 428)
        Me.Controls.Add(Me.panelWaveform)
        Me.Controls.Add(Me.lbModel)
        Me.Controls.Add(Me.bnClose)
        Me.Controls.Add(Me.bnShutdown)
        Me.Controls.Add(Me.bnSaveLaw)
        Me.Controls.Add(Me.bnStop)
        Me.Controls.Add(Me.bnCapture)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bnInit)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bnInit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bnCapture As System.Windows.Forms.Button
    Friend WithEvents bnStop As System.Windows.Forms.Button
    Friend WithEvents bnSaveLaw As System.Windows.Forms.Button
    Friend WithEvents bnShutdown As System.Windows.Forms.Button
    Friend WithEvents bnClose As System.Windows.Forms.Button
    Friend WithEvents lbModel As System.Windows.Forms.Label
    Friend WithEvents panelWaveform As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

End Class
