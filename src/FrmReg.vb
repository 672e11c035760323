''' <summary>
''' Shows this machine's serial from GetSerialNumber, lets the user copy it, and checks an entered
''' activation code against it with VerifyReg2. A match saves the code to My.Settings and sets the
''' shared gIsReg and strRegCode before closing; a failure keeps the form open with focus on the
''' code box. The two link labels open web pages, and closing the form in any way opens a further
''' page.
''' </summary>
Public Class FrmReg
    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        txtSerial.SelectAll()
        txtSerial.Copy()
    End Sub

    Private Sub BtnTest_Click(sender As Object, e As EventArgs) Handles BtnTest.Click
        Me.Close()
    End Sub

    Private Sub BtnRegister_Click(sender As Object, e As EventArgs) Handles BtnRegister.Click
        Dim strRegCodeNew As String
        strRegCodeNew = Trim(txtRegCode.Text)

        ' The trimmed code is what gets verified, but the untrimmed text is what gets saved and
        ' stored.
        If VerifyReg2(strRegCodeNew, txtSerial.Text) Then
            My.Settings.RegCode = txtRegCode.Text
            My.Settings.Save()
            gIsReg = True
            strRegCode = txtRegCode.Text
            MsgBox("激活成功！", vbInformation, "批量图片属性元数据修改工具")
            Me.Close()
        Else
            MsgBox("激活码错误！", vbCritical, "批量图片属性元数据修改工具")
            txtRegCode.Focus()
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked, LinkLabel2.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString)
    End Sub

    Public Sub New()

        ' 此调用是必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.Text = "批量图片属性元数据修改工具 - 0.71"
        txtSerial.Text = GetSerialNumber()
        LinkLabel1.Links.Add(0, Len(LinkLabel1.Text), "http://www.softvendor.example/soft/getregcode2.asp?id=batchMeta&sid=" & txtSerial.Text)
        LinkLabel2.Links.Add(0, Len(LinkLabel2.Text), "http://www.regsky.com/index.php?c=goods&a=info&zc_id=476")
    End Sub

    Private Sub FrmReg_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        System.Diagnostics.Process.Start("http://www.softvendor.example/soft")

    End Sub
End Class
