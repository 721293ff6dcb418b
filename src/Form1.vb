''' <summary>
''' Start-up form run by Main that keeps the program folder, an EARTHLib application and its camera
''' for other forms to use, and opens the search window.
''' </summary>
Public Class Form1

    Public startpath As String = Application.StartupPath   '程序所在的文件夹
    Public khapp As New EARTHLib.ApplicationGE               'Google Earth程序
    Public khv As EARTHLib.CameraInfoGE = khapp.GetCamera(1) 'Google Earth的视角

    <STAThread()> _
    Shared Sub Main()
        Application.Run(Form1)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '打开地名搜索窗口
        Form7.Show()
    End Sub

End Class
