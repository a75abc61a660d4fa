Namespace WormGear
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGuide
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.groupOutGeoPparam = New System.Windows.Forms.GroupBox()
        Me.RadioFindCentDist = New System.Windows.Forms.RadioButton()
        Me.RadioFindModule = New System.Windows.Forms.RadioButton()
        Me.groupDesignMethod = New System.Windows.Forms.GroupBox()
        Me.RadioTransmissionRatio = New System.Windows.Forms.RadioButton()
        Me.RadioDiametralQuotien = New System.Windows.Forms.RadioButton()
        Me.groupLoad = New System.Windows.Forms.GroupBox()
        Me.RadioFindSpeed = New System.Windows.Forms.RadioButton()
        Me.RadioFindTorque = New System.Windows.Forms.RadioButton()
        Me.RadioFindPower = New System.Windows.Forms.RadioButton()
        Me.groupDriver = New System.Windows.Forms.GroupBox()
        Me.RadioWormWheel = New System.Windows.Forms.RadioButton()
        Me.RadioWorm = New System.Windows.Forms.RadioButton()
        Me.groupCooling = New System.Windows.Forms.GroupBox()
        Me.groupLubrication = New System.Windows.Forms.GroupBox()
        Me.RadioOilLubrication = New System.Windows.Forms.RadioButton()
        Me.RadioSplashLubrication = New System.Windows.Forms.RadioButton()
        Me.CheckOilCooling = New System.Windows.Forms.CheckBox()
        Me.CheckWithFan = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.groupOutGeoPparam.SuspendLayout()
        Me.groupDesignMethod.SuspendLayout()
        Me.groupLoad.SuspendLayout()
        Me.groupDriver.SuspendLayout()
        Me.groupCooling.SuspendLayout()
        Me.groupLubrication.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupOutGeoPparam
        '
        Me.groupOutGeoPparam.Controls.Add(Me.RadioFindCentDist)
        Me.groupOutGeoPparam.Controls.Add(Me.RadioFindModule)
        Me.groupOutGeoPparam.Location = New System.Drawing.Point(9, 15)
        Me.groupOutGeoPparam.Name = "groupOutGeoPparam"
        Me.groupOutGeoPparam.Size = New System.Drawing.Size(325, 90)
        Me.groupOutGeoPparam.TabIndex = 0
        Me.groupOutGeoPparam.TabStop = False
        Me.groupOutGeoPparam.Text = "Output geometrical parameters ***"
        Me.groupOutGeoPparam.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'RadioFindCentDist
        '
        Me.RadioFindCentDist.Location = New System.Drawing.Point(15, 56)
        Me.RadioFindCentDist.Name = "RadioFindCentDist"
        Me.RadioFindCentDist.Size = New System.Drawing.Size(304, 17)
        Me.RadioFindCentDist.TabIndex = 1
        Me.RadioFindCentDist.TabStop = True
        Me.RadioFindCentDist.Text = "RadioButton2"
        Me.RadioFindCentDist.UseVisualStyleBackColor = True
        '
        'RadioFindModule
        '
        Me.RadioFindModule.Location = New System.Drawing.Point(15, 22)
        Me.RadioFindModule.Name = "RadioFindModule"
        Me.RadioFindModule.Size = New System.Drawing.Size(304, 17)
        Me.RadioFindModule.TabIndex = 0
        Me.RadioFindModule.TabStop = True
        Me.RadioFindModule.Text = "RadioButton1"
        Me.RadioFindModule.UseVisualStyleBackColor = True
        '
        'groupDesignMethod
        '
        Me.groupDesignMethod.Controls.Add(Me.RadioTransmissionRatio)
        Me.groupDesignMethod.Controls.Add(Me.RadioDiametralQuotien)
        Me.groupDesignMethod.Location = New System.Drawing.Point(9, 111)
        Me.groupDesignMethod.Name = "groupDesignMethod"
        Me.groupDesignMethod.Size = New System.Drawing.Size(325, 96)
        Me.groupDesignMethod.TabIndex = 2
        Me.groupDesignMethod.TabStop = False
        Me.groupDesignMethod.Text = "Design Method ***"
        Me.groupDesignMethod.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'RadioTransmissionRatio
        '
        Me.RadioTransmissionRatio.Location = New System.Drawing.Point(15, 63)
        Me.RadioTransmissionRatio.Name = "RadioTransmissionRatio"
        Me.RadioTransmissionRatio.Size = New System.Drawing.Size(304, 17)
        Me.RadioTransmissionRatio.TabIndex = 3
        Me.RadioTransmissionRatio.TabStop = True
        Me.RadioTransmissionRatio.Text = "RadioButton4"
        Me.RadioTransmissionRatio.UseVisualStyleBackColor = True
        '
        'RadioDiametralQuotien
        '
        Me.RadioDiametralQuotien.Location = New System.Drawing.Point(15, 30)
        Me.RadioDiametralQuotien.Name = "RadioDiametralQuotien"
        Me.RadioDiametralQuotien.Size = New System.Drawing.Size(304, 17)
        Me.RadioDiametralQuotien.TabIndex = 2
        Me.RadioDiametralQuotien.TabStop = True
        Me.RadioDiametralQuotien.Text = "RadioButton3"
        Me.RadioDiametralQuotien.UseVisualStyleBackColor = True
        '
        'groupLoad
        '
        Me.groupLoad.Controls.Add(Me.RadioFindSpeed)
        Me.groupLoad.Controls.Add(Me.RadioFindTorque)
        Me.groupLoad.Controls.Add(Me.RadioFindPower)
        Me.groupLoad.Location = New System.Drawing.Point(9, 213)
        Me.groupLoad.Name = "groupLoad"
        Me.groupLoad.Size = New System.Drawing.Size(325, 132)
        Me.groupLoad.TabIndex = 4
        Me.groupLoad.TabStop = False
        Me.groupLoad.Text = "Load ***"
        Me.groupLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'RadioFindSpeed
        '
        Me.RadioFindSpeed.Location = New System.Drawing.Point(15, 98)
        Me.RadioFindSpeed.Name = "RadioFindSpeed"
        Me.RadioFindSpeed.Size = New System.Drawing.Size(304, 17)
        Me.RadioFindSpeed.TabIndex = 6
        Me.RadioFindSpeed.TabStop = True
        Me.RadioFindSpeed.Text = "RadioButton7"
        Me.RadioFindSpeed.UseVisualStyleBackColor = True
        '
        'RadioFindTorque
        '
        Me.RadioFindTorque.Location = New System.Drawing.Point(15, 67)
        Me.RadioFindTorque.Name = "RadioFindTorque"
        Me.RadioFindTorque.Size = New System.Drawing.Size(304, 17)
        Me.RadioFindTorque.TabIndex = 5
        Me.RadioFindTorque.TabStop = True
        Me.RadioFindTorque.Text = "RadioButton6"
        Me.RadioFindTorque.UseVisualStyleBackColor = True
        '
        'RadioFindPower
        '
        Me.RadioFindPower.Location = New System.Drawing.Point(15, 33)
        Me.RadioFindPower.Name = "RadioFindPower"
        Me.RadioFindPower.Size = New System.Drawing.Size(304, 17)
        Me.RadioFindPower.TabIndex = 4
        Me.RadioFindPower.TabStop = True
        Me.RadioFindPower.Text = "RadioButton5"
        Me.RadioFindPower.UseVisualStyleBackColor = True
        '
        'groupDriver
        '
        Me.groupDriver.Controls.Add(Me.RadioWormWheel)
        Me.groupDriver.Controls.Add(Me.RadioWorm)
        Me.groupDriver.Location = New System.Drawing.Point(348, 15)
        Me.groupDriver.Name = "groupDriver"
        Me.groupDriver.Size = New System.Drawing.Size(325, 90)
        Me.groupDriver.TabIndex = 7
        Me.groupDriver.TabStop = False
        Me.groupDriver.Text = "Driver ***"
        Me.groupDriver.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'RadioWormWheel
        '
        Me.RadioWormWheel.Location = New System.Drawing.Point(17, 56)
        Me.RadioWormWheel.Name = "RadioWormWheel"
        Me.RadioWormWheel.Size = New System.Drawing.Size(300, 17)
        Me.RadioWormWheel.TabIndex = 8
        Me.RadioWormWheel.TabStop = True
        Me.RadioWormWheel.Text = "RadioButton9"
        Me.RadioWormWheel.UseVisualStyleBackColor = True
        '
        'RadioWorm
        '
        Me.RadioWorm.Location = New System.Drawing.Point(17, 22)
        Me.RadioWorm.Name = "RadioWorm"
        Me.RadioWorm.Size = New System.Drawing.Size(300, 17)
        Me.RadioWorm.TabIndex = 7
        Me.RadioWorm.TabStop = True
        Me.RadioWorm.Text = "RadioButton8"
        Me.RadioWorm.UseVisualStyleBackColor = True
        '
        'groupCooling
        '
        Me.groupCooling.Controls.Add(Me.groupLubrication)
        Me.groupCooling.Controls.Add(Me.CheckOilCooling)
        Me.groupCooling.Controls.Add(Me.CheckWithFan)
        Me.groupCooling.Location = New System.Drawing.Point(348, 111)
        Me.groupCooling.Name = "groupCooling"
        Me.groupCooling.Size = New System.Drawing.Size(325, 203)
        Me.groupCooling.TabIndex = 9
        Me.groupCooling.TabStop = False
        Me.groupCooling.Text = "Lubrication and Cooling ***"
        Me.groupCooling.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'groupLubrication
        '
        Me.groupLubrication.Controls.Add(Me.RadioOilLubrication)
        Me.groupLubrication.Controls.Add(Me.RadioSplashLubrication)
        Me.groupLubrication.Location = New System.Drawing.Point(6, 102)
        Me.groupLubrication.Name = "groupLubrication"
        Me.groupLubrication.Size = New System.Drawing.Size(311, 94)
        Me.groupLubrication.TabIndex = 11
        Me.groupLubrication.TabStop = False
        Me.groupLubrication.Text = "GroupBox6"
        Me.groupLubrication.FlatStyle = System.Windows.Forms.FlatStyle.System
        '
        'RadioOilLubrication
        '
        Me.RadioOilLubrication.Location = New System.Drawing.Point(11, 66)
        Me.RadioOilLubrication.Name = "RadioOilLubrication"
        Me.RadioOilLubrication.Size = New System.Drawing.Size(294, 17)
        Me.RadioOilLubrication.TabIndex = 12
        Me.RadioOilLubrication.TabStop = True
        Me.RadioOilLubrication.Text = "RadioButton11"
        Me.RadioOilLubrication.UseVisualStyleBackColor = True
        '
        'RadioSplashLubrication
        '
        Me.RadioSplashLubrication.Location = New System.Drawing.Point(11, 32)
        Me.RadioSplashLubrication.Name = "RadioSplashLubrication"
        Me.RadioSplashLubrication.Size = New System.Drawing.Size(294, 17)
        Me.RadioSplashLubrication.TabIndex = 11
        Me.RadioSplashLubrication.TabStop = True
        Me.RadioSplashLubrication.Text = "RadioButton10"
        Me.RadioSplashLubrication.UseVisualStyleBackColor = True
        '
        'CheckOilCooling
        '
        Me.CheckOilCooling.Location = New System.Drawing.Point(17, 56)
        Me.CheckOilCooling.Name = "CheckOilCooling"
        Me.CheckOilCooling.Size = New System.Drawing.Size(300, 32)
        Me.CheckOilCooling.TabIndex = 10
        Me.CheckOilCooling.Text = "CheckBox2"
        Me.CheckOilCooling.UseVisualStyleBackColor = True
        '
        'CheckWithFan
        '
        Me.CheckWithFan.Location = New System.Drawing.Point(17, 30)
        Me.CheckWithFan.Name = "CheckWithFan"
        Me.CheckWithFan.Size = New System.Drawing.Size(300, 17)
        Me.CheckWithFan.TabIndex = 9
        Me.CheckWithFan.Text = "CheckBox1"
        Me.CheckWithFan.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(500, 320)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(79, 25)
        Me.btnOk.TabIndex = 13
        Me.btnOk.Text = "btnOk"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(594, 320)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(79, 25)
        Me.btnHelp.TabIndex = 14
        Me.btnHelp.Text = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmGuide
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(685, 352)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.groupCooling)
        Me.Controls.Add(Me.groupDriver)
        Me.Controls.Add(Me.groupLoad)
        Me.Controls.Add(Me.groupDesignMethod)
        Me.Controls.Add(Me.groupOutGeoPparam)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGuide"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmGuide"
        Me.groupOutGeoPparam.ResumeLayout(False)
        Me.groupDesignMethod.ResumeLayout(False)
        Me.groupLoad.ResumeLayout(False)
        Me.groupDriver.ResumeLayout(False)
        Me.groupCooling.ResumeLayout(False)
        Me.groupLubrication.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents groupOutGeoPparam As System.Windows.Forms.GroupBox
    Friend WithEvents groupDesignMethod As System.Windows.Forms.GroupBox
    Friend WithEvents groupLoad As System.Windows.Forms.GroupBox
    Friend WithEvents groupDriver As System.Windows.Forms.GroupBox
    Friend WithEvents groupCooling As System.Windows.Forms.GroupBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents groupLubrication As System.Windows.Forms.GroupBox
    Friend WithEvents CheckOilCooling As System.Windows.Forms.CheckBox
    Friend WithEvents CheckWithFan As System.Windows.Forms.CheckBox
    Friend WithEvents RadioFindCentDist As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFindModule As System.Windows.Forms.RadioButton
    Friend WithEvents RadioTransmissionRatio As System.Windows.Forms.RadioButton
    Friend WithEvents RadioDiametralQuotien As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFindSpeed As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFindTorque As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFindPower As System.Windows.Forms.RadioButton
    Friend WithEvents RadioWormWheel As System.Windows.Forms.RadioButton
    Friend WithEvents RadioWorm As System.Windows.Forms.RadioButton
    Friend WithEvents RadioOilLubrication As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSplashLubrication As System.Windows.Forms.RadioButton
End Class
End Namespace
