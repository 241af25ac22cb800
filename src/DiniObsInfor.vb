' Dialog form that collects observation details (weather, imaging, wind, staff, equipment and
' terrain) through combo boxes bound to fixed string arrays. Load binds each array and sets
' defaults. The OK handler checks the required fields in order and, on the first failure, shows a
' message and sets DialogResult to Cancel.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Public Partial Class DiniObsInfor
    Inherits Form
  
    '导向仪器设置要求的填写项目
    Public sTianQi() As String = {"晴", "阴", "多云", "少云", "雨", "雪"}
    ''' <summary>
    ''' The three staff lists share names in different orders, so the same default index can pick a
    ''' different person per role; index 1 gives different entries for recorder and checker.
    ''' </summary>
    Public sGuanCe() As String = {"周文涛", "陈  东", "吴子豪", "林晨曦", "马  骏", "胡  平", "高  峰", "黄启航", "徐振宇", "何俊杰"}
    Public sJianCha() As String = {"罗  兵", "陈  东", "吴子豪", "林晨曦", "马  骏", "胡  平", "高  峰", "黄启航", "徐振宇", "何俊杰"}
    Public sJiLu() As String = {"陈  东", "罗  兵", "吴子豪", "林晨曦", "马  骏", "胡  平", "高  峰", "黄启航", "徐振宇", "何俊杰"}
    Public sChengXiang() As String = {"清晰", "一般"}
    Public sTuZhi() As String = {"沥青路", "水泥路", "硬化路", "砂土", "粘土", "砂砾", "砾石", "卵石", "软石", "坚石"}
    ''' <summary>
    ''' All wind values are strings, and the last entry is text rather than a number.
    ''' </summary>
    Public sFengLi() As String = {"0", "1", "2", "3", "4", "5", "6", "7", "以下不计"}
    Public sFengXiang() As String = {"东", "南", "西", "北", "东南", "西南", "东北", "西北"}
    Public sYiQiDengJi() As String = {"S1", "S3", "S03", "S05"}

    Private Sub DiniObsInfor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        '导向仪器基本设置要求的填写项目
        comboBoxWind.DataSource = sFengLi
        comboBoxWindDir.DataSource = sFengXiang
        comboBoxPerObs.DataSource = sGuanCe
        comboBoxPerRcd.DataSource = sJiLu
        comboBoxEqpDeg.DataSource = sYiQiDengJi
        comboBoxPerChk.DataSource = sJianCha
        comboBoxWeather.DataSource = sTianQi
        comboBoxImage.DataSource = sChengXiang
        comboBoxTerrene.DataSource = sTuZhi

        comboBoxWeather.SelectedIndex = 0
        comboBoxImage.SelectedIndex = 0
        ' Each default index must stay below its bound array's length.
        comboBoxPerObs.SelectedIndex = 2
        comboBoxPerRcd.SelectedIndex = 1
        comboBoxPerChk.SelectedIndex = 1
        ' Setting this runs the CheckedChanged handler below when the value changes, which enables
        ' the date picker.
        checkBox1.Checked = True
    End Sub

    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOK.Click
        ''如果未填写天气或者成像
        If comboBoxWeather.Text.Trim().Length <= 0 Or comboBoxImage.Text.Trim().Length <= 0 Then
            MessageBox.Show("必须填写 <天气、成像> 等2项！")
            ' Setting DialogResult closes a modally shown form and reports Cancel to the caller.
            Me.DialogResult = DialogResult.Cancel
        ''填写风力信息后必须填写风向
        ElseIf comboBoxWind.Text.Trim().Length > 0 And comboBoxWindDir.Text.Trim().Length <= 0 Then
            MessageBox.Show("填写 <风力> 项后必须填写 <风向>！")
            Me.DialogResult = DialogResult.Cancel
        ''人员信息要求观测、记录、检查三方面必须同时填写
        ElseIf comboBoxPerObs.Text.Trim().Length <= 0 Or comboBoxPerRcd.Text.Trim().Length <= 0 Or comboBoxPerChk.Text.Trim().Length <= 0 Then
            MessageBox.Show("必须填写 <观测者、记录者、检查者> 等3项！")
            Me.DialogResult = DialogResult.Cancel
        ''填写设备信息要求必须同时填写:仪器类型、前尺编号、后尺编号、仪器等级
        ElseIf textEqpType.Text.Trim().Length <= 0 Or textRuleFNum.Text.Trim().Length <= 0 Or textRuleBNum.Text.Trim().Length <= 0 Or comboBoxEqpDeg.Text.Trim().Length <= 0 Then
            MessageBox.Show("必须填写 <仪器类型、前后尺编号、仪器等级> 等4项！")
            Me.DialogResult = DialogResult.Cancel

        Else

        End If
    End Sub

    Private Sub checkBox1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkBox1.CheckedChanged
        If checkBox1.Checked Then
            dateTimeObs.Enabled = True
        Else
            dateTimeObs.Enabled = False
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
