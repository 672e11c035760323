' Lets the user pick an existing folder and choose whether to include subfolders, returning both
' through Form1's shared fields strFolder and bAddSubFolder. Load prefills the box only with a
' saved path that still exists.
Imports System.IO

Public Class FrmFolder

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' A missing or empty path leaves DialogResult unset, so the dialog stays open while the
        ' folder browser is reopened for a choice.
        If Not Directory.Exists(txtFolder.Text) Then
            MsgBox("请输入要添加文件的目录？", vbInformation, Me.Text)
            btnSelectFolder_Click(sender, e)
        Else
            Me.DialogResult = DialogResult.OK
            Form1.strFolder = txtFolder.Text
            Form1.bAddSubFolder = chkSubFolder.Checked
        End If
    End Sub

    Private Sub btnSelectFolder_Click(sender As Object, e As EventArgs) Handles btnSelectFolder.Click
        FolderBrowserDialog1.ShowNewFolderButton = False
        If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
            txtFolder.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub FrmFolder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not Form1.strFolder.Equals("") AndAlso Directory.Exists(Form1.strFolder) Then
            txtFolder.Text = Form1.strFolder
        Else
            txtFolder.Text = ""
        End If
    End Sub
End Class
