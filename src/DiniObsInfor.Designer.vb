<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DiniObsInfor
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所需
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiniObsInfor))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.label24 = New System.Windows.Forms.Label()
        Me.label23 = New System.Windows.Forms.Label()
        Me.label22 = New System.Windows.Forms.Label()
        Me.label21 = New System.Windows.Forms.Label()
        Me.textRuleBCons = New System.Windows.Forms.TextBox()
        Me.label14 = New System.Windows.Forms.Label()
        Me.textRuleBNum = New System.Windows.Forms.TextBox()
        Me.label15 = New System.Windows.Forms.Label()
        Me.textRuleFCons = New System.Windows.Forms.TextBox()
        Me.label10 = New System.Windows.Forms.Label()
        Me.textRuleFNum = New System.Windows.Forms.TextBox()
        Me.label13 = New System.Windows.Forms.Label()
        Me.comboBoxEqpDeg = New System.Windows.Forms.ComboBox()
        Me.label11 = New System.Windows.Forms.Label()
        Me.textEqpType = New System.Windows.Forms.TextBox()
        Me.label12 = New System.Windows.Forms.Label()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.label20 = New System.Windows.Forms.Label()
        Me.label19 = New System.Windows.Forms.Label()
        Me.label18 = New System.Windows.Forms.Label()
        Me.comboBoxPerChk = New System.Windows.Forms.ComboBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.comboBoxPerRcd = New System.Windows.Forms.ComboBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.comboBoxPerObs = New System.Windows.Forms.ComboBox()
        Me.label9 = New System.Windows.Forms.Label()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.checkBox1 = New System.Windows.Forms.CheckBox()
        Me.dateTimeObs = New System.Windows.Forms.DateTimePicker()
        Me.label17 = New System.Windows.Forms.Label()
        Me.label16 = New System.Windows.Forms.Label()
        Me.comboBoxWindDir = New System.Windows.Forms.ComboBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.comboBoxWind = New System.Windows.Forms.ComboBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.comboBoxTerrene = New System.Windows.Forms.ComboBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.comboBoxImage = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.comboBoxWeather = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.groupBox3.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(398, 291)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(78, 31)
        Me.btnCancel.TabIndex = 21
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOK.Location = New System.Drawing.Point(397, 240)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(78, 31)
        Me.BtnOK.TabIndex = 20
        Me.BtnOK.Text = "确定"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.label24)
        Me.groupBox3.Controls.Add(Me.label23)
        Me.groupBox3.Controls.Add(Me.label22)
        Me.groupBox3.Controls.Add(Me.label21)
        Me.groupBox3.Controls.Add(Me.textRuleBCons)
        Me.groupBox3.Controls.Add(Me.label14)
        Me.groupBox3.Controls.Add(Me.textRuleBNum)
        Me.groupBox3.Controls.Add(Me.label15)
        Me.groupBox3.Controls.Add(Me.textRuleFCons)
        Me.groupBox3.Controls.Add(Me.label10)
        Me.groupBox3.Controls.Add(Me.textRuleFNum)
        Me.groupBox3.Controls.Add(Me.label13)
        Me.groupBox3.Controls.Add(Me.comboBoxEqpDeg)
        Me.groupBox3.Controls.Add(Me.label11)
        Me.groupBox3.Controls.Add(Me.textEqpType)
        Me.groupBox3.Controls.Add(Me.label12)
        Me.groupBox3.Location = New System.Drawing.Point(12, 229)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(362, 123)
        Me.groupBox3.TabIndex = 19
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "设备"
        '
        'label24
        '
        Me.label24.AutoSize = True
        Me.label24.ForeColor = System.Drawing.Color.Red
        Me.label24.Location = New System.Drawing.Point(72, 91)
        Me.label24.Name = "label24"
        Me.label24.Size = New System.Drawing.Size(11, 12)
        Me.label24.TabIndex = 23
        Me.label24.Text = "*"
        '
        'label23
        '
        Me.label23.AutoSize = True
        Me.label23.ForeColor = System.Drawing.Color.Red
        Me.label23.Location = New System.Drawing.Point(72, 62)
        Me.label23.Name = "label23"
        Me.label23.Size = New System.Drawing.Size(11, 12)
        Me.label23.TabIndex = 22
        Me.label23.Text = "*"
        '
        'label22
        '
        Me.label22.AutoSize = True
        Me.label22.ForeColor = System.Drawing.Color.Red
        Me.label22.Location = New System.Drawing.Point(247, 26)
        Me.label22.Name = "label22"
        Me.label22.Size = New System.Drawing.Size(11, 12)
        Me.label22.TabIndex = 21
        Me.label22.Text = "*"
        '
        'label21
        '
        Me.label21.AutoSize = True
        Me.label21.ForeColor = System.Drawing.Color.Red
        Me.label21.Location = New System.Drawing.Point(72, 26)
        Me.label21.Name = "label21"
        Me.label21.Size = New System.Drawing.Size(11, 12)
        Me.label21.TabIndex = 12
        Me.label21.Text = "*"
        '
        'textRuleBCons
        '
        Me.textRuleBCons.Location = New System.Drawing.Point(264, 88)
        Me.textRuleBCons.Name = "textRuleBCons"
        Me.textRuleBCons.Size = New System.Drawing.Size(74, 21)
        Me.textRuleBCons.TabIndex = 14
        '
        'label14
        '
        Me.label14.AutoSize = True
        Me.label14.Location = New System.Drawing.Point(216, 94)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(29, 12)
        Me.label14.TabIndex = 20
        Me.label14.Text = "常数"
        '
        'textRuleBNum
        '
        Me.textRuleBNum.Location = New System.Drawing.Point(89, 85)
        Me.textRuleBNum.Name = "textRuleBNum"
        Me.textRuleBNum.Size = New System.Drawing.Size(101, 21)
        Me.textRuleBNum.TabIndex = 13
        Me.textRuleBNum.Text = "400174"
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.Location = New System.Drawing.Point(19, 91)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(53, 12)
        Me.label15.TabIndex = 18
        Me.label15.Text = "后尺编号"
        '
        'textRuleFCons
        '
        Me.textRuleFCons.Location = New System.Drawing.Point(264, 56)
        Me.textRuleFCons.Name = "textRuleFCons"
        Me.textRuleFCons.Size = New System.Drawing.Size(74, 21)
        Me.textRuleFCons.TabIndex = 12
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(216, 62)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(29, 12)
        Me.label10.TabIndex = 16
        Me.label10.Text = "常数"
        '
        'textRuleFNum
        '
        Me.textRuleFNum.Location = New System.Drawing.Point(89, 53)
        Me.textRuleFNum.Name = "textRuleFNum"
        Me.textRuleFNum.Size = New System.Drawing.Size(101, 21)
        Me.textRuleFNum.TabIndex = 11
        Me.textRuleFNum.Text = "400173"
        '
        'label13
        '
        Me.label13.AutoSize = True
        Me.label13.Location = New System.Drawing.Point(19, 59)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(53, 12)
        Me.label13.TabIndex = 14
        Me.label13.Text = "前尺编号"
        '
        'comboBoxEqpDeg
        '
        Me.comboBoxEqpDeg.FormattingEnabled = True
        Me.comboBoxEqpDeg.Items.AddRange(New Object() {"S3", "S1", "S05"})
        Me.comboBoxEqpDeg.Location = New System.Drawing.Point(264, 23)
        Me.comboBoxEqpDeg.Name = "comboBoxEqpDeg"
        Me.comboBoxEqpDeg.Size = New System.Drawing.Size(74, 20)
        Me.comboBoxEqpDeg.TabIndex = 10
        Me.comboBoxEqpDeg.Text = "等级"
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.Location = New System.Drawing.Point(218, 26)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(29, 12)
        Me.label11.TabIndex = 9
        Me.label11.Text = "等级"
        '
        'textEqpType
        '
        Me.textEqpType.Location = New System.Drawing.Point(89, 20)
        Me.textEqpType.Name = "textEqpType"
        Me.textEqpType.Size = New System.Drawing.Size(101, 21)
        Me.textEqpType.TabIndex = 9
        Me.textEqpType.Text = "Dini"
        '
        'label12
        '
        Me.label12.AutoSize = True
        Me.label12.Location = New System.Drawing.Point(19, 26)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(53, 12)
        Me.label12.TabIndex = 7
        Me.label12.Text = "仪器类型"
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.label20)
        Me.groupBox2.Controls.Add(Me.label19)
        Me.groupBox2.Controls.Add(Me.label18)
        Me.groupBox2.Controls.Add(Me.comboBoxPerChk)
        Me.groupBox2.Controls.Add(Me.label7)
        Me.groupBox2.Controls.Add(Me.comboBoxPerRcd)
        Me.groupBox2.Controls.Add(Me.label8)
        Me.groupBox2.Controls.Add(Me.comboBoxPerObs)
        Me.groupBox2.Controls.Add(Me.label9)
        Me.groupBox2.Location = New System.Drawing.Point(12, 140)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(464, 67)
        Me.groupBox2.TabIndex = 18
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "人员"
        '
        'label20
        '
        Me.label20.AutoSize = True
        Me.label20.ForeColor = System.Drawing.Color.Red
        Me.label20.Location = New System.Drawing.Point(351, 30)
        Me.label20.Name = "label20"
        Me.label20.Size = New System.Drawing.Size(11, 12)
        Me.label20.TabIndex = 16
        Me.label20.Text = "*"
        '
        'label19
        '
        Me.label19.AutoSize = True
        Me.label19.ForeColor = System.Drawing.Color.Red
        Me.label19.Location = New System.Drawing.Point(201, 30)
        Me.label19.Name = "label19"
        Me.label19.Size = New System.Drawing.Size(11, 12)
        Me.label19.TabIndex = 15
        Me.label19.Text = "*"
        '
        'label18
        '
        Me.label18.AutoSize = True
        Me.label18.ForeColor = System.Drawing.Color.Red
        Me.label18.Location = New System.Drawing.Point(48, 30)
        Me.label18.Name = "label18"
        Me.label18.Size = New System.Drawing.Size(11, 12)
        Me.label18.TabIndex = 14
        Me.label18.Text = "*"
        '
        'comboBoxPerChk
        '
        Me.comboBoxPerChk.FormattingEnabled = True
        Me.comboBoxPerChk.Items.AddRange(New Object() {"*请输入*", "陈  东", "谢雨桐", "胡  平", "周文涛", "韩书墨", "唐欣怡", "冯若水", "黄启航", "林晨曦", "高  峰"})
        Me.comboBoxPerChk.Location = New System.Drawing.Point(369, 26)
        Me.comboBoxPerChk.Name = "comboBoxPerChk"
        Me.comboBoxPerChk.Size = New System.Drawing.Size(74, 20)
        Me.comboBoxPerChk.Sorted = True
        Me.comboBoxPerChk.TabIndex = 8
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(323, 30)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(29, 12)
        Me.label7.TabIndex = 11
        Me.label7.Text = "检查"
        '
        'comboBoxPerRcd
        '
        Me.comboBoxPerRcd.FormattingEnabled = True
        Me.comboBoxPerRcd.Items.AddRange(New Object() {"*请输入*", "邓家乐", "徐振宇", "陈  东", "何俊杰", "谢雨桐", "胡  平", "周文涛", "韩书墨", "林晨曦", "高  峰"})
        Me.comboBoxPerRcd.Location = New System.Drawing.Point(218, 26)
        Me.comboBoxPerRcd.Name = "comboBoxPerRcd"
        Me.comboBoxPerRcd.Size = New System.Drawing.Size(74, 20)
        Me.comboBoxPerRcd.Sorted = True
        Me.comboBoxPerRcd.TabIndex = 7
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(171, 30)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(29, 12)
        Me.label8.TabIndex = 9
        Me.label8.Text = "记录"
        '
        'comboBoxPerObs
        '
        Me.comboBoxPerObs.FormattingEnabled = True
        Me.comboBoxPerObs.Items.AddRange(New Object() {"*请输入*", "邓家乐", "徐振宇", "陈  东", "何俊杰", "谢雨桐", "胡  平", "周文涛", "韩书墨", "高  峰", "彭晋安"})
        Me.comboBoxPerObs.Location = New System.Drawing.Point(65, 26)
        Me.comboBoxPerObs.Name = "comboBoxPerObs"
        Me.comboBoxPerObs.Size = New System.Drawing.Size(74, 20)
        Me.comboBoxPerObs.Sorted = True
        Me.comboBoxPerObs.TabIndex = 6
        '
        'label9
        '
        Me.label9.AutoSize = True
        Me.label9.Location = New System.Drawing.Point(19, 30)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(29, 12)
        Me.label9.TabIndex = 7
        Me.label9.Text = "观测"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.checkBox1)
        Me.groupBox1.Controls.Add(Me.dateTimeObs)
        Me.groupBox1.Controls.Add(Me.label17)
        Me.groupBox1.Controls.Add(Me.label16)
        Me.groupBox1.Controls.Add(Me.comboBoxWindDir)
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Controls.Add(Me.comboBoxWind)
        Me.groupBox1.Controls.Add(Me.label6)
        Me.groupBox1.Controls.Add(Me.comboBoxTerrene)
        Me.groupBox1.Controls.Add(Me.label4)
        Me.groupBox1.Controls.Add(Me.comboBoxImage)
        Me.groupBox1.Controls.Add(Me.label3)
        Me.groupBox1.Controls.Add(Me.comboBoxWeather)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Location = New System.Drawing.Point(12, 16)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(464, 107)
        Me.groupBox1.TabIndex = 17
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "自然环境"
        '
        'checkBox1
        '
        Me.checkBox1.AutoSize = True
        Me.checkBox1.Location = New System.Drawing.Point(305, 72)
        Me.checkBox1.Name = "checkBox1"
        Me.checkBox1.Size = New System.Drawing.Size(15, 14)
        Me.checkBox1.TabIndex = 15
        Me.checkBox1.UseVisualStyleBackColor = True
        '
        'dateTimeObs
        '
        Me.dateTimeObs.Checked = False
        Me.dateTimeObs.Location = New System.Drawing.Point(327, 69)
        Me.dateTimeObs.Name = "dateTimeObs"
        Me.dateTimeObs.Size = New System.Drawing.Size(115, 21)
        Me.dateTimeObs.TabIndex = 14
        '
        'label17
        '
        Me.label17.AutoSize = True
        Me.label17.ForeColor = System.Drawing.Color.Red
        Me.label17.Location = New System.Drawing.Point(203, 31)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(11, 12)
        Me.label17.TabIndex = 13
        Me.label17.Text = "*"
        '
        'label16
        '
        Me.label16.AutoSize = True
        Me.label16.ForeColor = System.Drawing.Color.Red
        Me.label16.Location = New System.Drawing.Point(51, 31)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(11, 12)
        Me.label16.TabIndex = 12
        Me.label16.Text = "*"
        '
        'comboBoxWindDir
        '
        Me.comboBoxWindDir.FormattingEnabled = True
        Me.comboBoxWindDir.Items.AddRange(New Object() {"", "东", "南", "西", "北", "东南", "东北", "西南", "西北"})
        Me.comboBoxWindDir.Location = New System.Drawing.Point(220, 67)
        Me.comboBoxWindDir.Name = "comboBoxWindDir"
        Me.comboBoxWindDir.Size = New System.Drawing.Size(74, 20)
        Me.comboBoxWindDir.TabIndex = 5
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(174, 70)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(29, 12)
        Me.label5.TabIndex = 9
        Me.label5.Text = "风向"
        '
        'comboBoxWind
        '
        Me.comboBoxWind.FormattingEnabled = True
        Me.comboBoxWind.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "以下不适合观测"})
        Me.comboBoxWind.Location = New System.Drawing.Point(68, 67)
        Me.comboBoxWind.Name = "comboBoxWind"
        Me.comboBoxWind.Size = New System.Drawing.Size(74, 20)
        Me.comboBoxWind.TabIndex = 4
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(22, 70)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(29, 12)
        Me.label6.TabIndex = 7
        Me.label6.Text = "风力"
        '
        'comboBoxTerrene
        '
        Me.comboBoxTerrene.FormattingEnabled = True
        Me.comboBoxTerrene.Items.AddRange(New Object() {"沥青路面", "水泥路面", "硬化路面", "砂土", "粘土", "砂砾", "砾石", "卵石", "软石", "坚石"})
        Me.comboBoxTerrene.Location = New System.Drawing.Point(369, 31)
        Me.comboBoxTerrene.Name = "comboBoxTerrene"
        Me.comboBoxTerrene.Size = New System.Drawing.Size(74, 20)
        Me.comboBoxTerrene.TabIndex = 3
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(323, 34)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(29, 12)
        Me.label4.TabIndex = 5
        Me.label4.Text = "土质"
        '
        'comboBoxImage
        '
        Me.comboBoxImage.FormattingEnabled = True
        Me.comboBoxImage.Items.AddRange(New Object() {"清晰", "一般"})
        Me.comboBoxImage.Location = New System.Drawing.Point(220, 28)
        Me.comboBoxImage.Name = "comboBoxImage"
        Me.comboBoxImage.Size = New System.Drawing.Size(74, 20)
        Me.comboBoxImage.TabIndex = 2
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(174, 31)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(29, 12)
        Me.label3.TabIndex = 3
        Me.label3.Text = "成像"
        '
        'comboBoxWeather
        '
        Me.comboBoxWeather.FormattingEnabled = True
        Me.comboBoxWeather.Items.AddRange(New Object() {"晴", "阴", "多云", "小雨"})
        Me.comboBoxWeather.Location = New System.Drawing.Point(68, 28)
        Me.comboBoxWeather.Name = "comboBoxWeather"
        Me.comboBoxWeather.Size = New System.Drawing.Size(74, 20)
        Me.comboBoxWeather.TabIndex = 1
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(22, 31)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(29, 12)
        Me.label2.TabIndex = 1
        Me.label2.Text = "天气"
        '
        'DiniObsInfor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 368)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DiniObsInfor"
        Me.Text = "水准观测基本信息"
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox3.PerformLayout()
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents BtnOK As System.Windows.Forms.Button
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents label24 As System.Windows.Forms.Label
    Private WithEvents label23 As System.Windows.Forms.Label
    Private WithEvents label22 As System.Windows.Forms.Label
    Private WithEvents label21 As System.Windows.Forms.Label
    Public WithEvents textRuleBCons As System.Windows.Forms.TextBox
    Private WithEvents label14 As System.Windows.Forms.Label
    Public WithEvents textRuleBNum As System.Windows.Forms.TextBox
    Private WithEvents label15 As System.Windows.Forms.Label
    Public WithEvents textRuleFCons As System.Windows.Forms.TextBox
    Private WithEvents label10 As System.Windows.Forms.Label
    Public WithEvents textRuleFNum As System.Windows.Forms.TextBox
    Private WithEvents label13 As System.Windows.Forms.Label
    Public WithEvents comboBoxEqpDeg As System.Windows.Forms.ComboBox
    Private WithEvents label11 As System.Windows.Forms.Label
    Public WithEvents textEqpType As System.Windows.Forms.TextBox
    Private WithEvents label12 As System.Windows.Forms.Label
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents label20 As System.Windows.Forms.Label
    Private WithEvents label19 As System.Windows.Forms.Label
    Private WithEvents label18 As System.Windows.Forms.Label
    Public WithEvents comboBoxPerChk As System.Windows.Forms.ComboBox
    Private WithEvents label7 As System.Windows.Forms.Label
    Public WithEvents comboBoxPerRcd As System.Windows.Forms.ComboBox
    Private WithEvents label8 As System.Windows.Forms.Label
    Public WithEvents comboBoxPerObs As System.Windows.Forms.ComboBox
    Private WithEvents label9 As System.Windows.Forms.Label
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents checkBox1 As System.Windows.Forms.CheckBox
    Public WithEvents dateTimeObs As System.Windows.Forms.DateTimePicker
    Private WithEvents label17 As System.Windows.Forms.Label
    Private WithEvents label16 As System.Windows.Forms.Label
    Public WithEvents comboBoxWindDir As System.Windows.Forms.ComboBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Public WithEvents comboBoxWind As System.Windows.Forms.ComboBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Public WithEvents comboBoxTerrene As System.Windows.Forms.ComboBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Public WithEvents comboBoxImage As System.Windows.Forms.ComboBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Public WithEvents comboBoxWeather As System.Windows.Forms.ComboBox
    Private WithEvents label2 As System.Windows.Forms.Label
End Class
