''' <summary>
''' Asks for an operator password before a guarded command. OK compares the text with
''' Common.OperatePW and sets Common.OperatePower: Technician1 (0, 0) gives 2, Technician2 (0, 1)
''' gives 3, Engineer (1, 0) gives 4 and anything else 0. Cancel leaves OperatePower as it was.
''' </summary>
Public Class InPW
    Public Shared Title_C() As String = {"密码", "请输入操作密码", "确定", "取消"}
    Public Shared Title_TW() As String = {"密碼", "請輸入操作密碼", "確定", "取消"}
    Public Shared Title_E() As String = {"Password", "Please input the password", "OK", "Cancel"}

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InPW_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The texts follow Common.Language each time the dialog opens.
        Text = Common.GetDisplayStr(Title_C, Title_TW, Title_E, 0)
        Label1.Text = Common.GetDisplayStr(Title_C, Title_TW, Title_E, 1)
        Button1.Text = Common.GetDisplayStr(Title_C, Title_TW, Title_E, 2)
        Button2.Text = Common.GetDisplayStr(Title_C, Title_TW, Title_E, 3)
        TextBox1.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If TextBox1.Text = Common.OperatePW(0, 0) Then
            Common.OperatePower = 2
        ElseIf TextBox1.Text = Common.OperatePW(0, 1) Then
            Common.OperatePower = 3
        ElseIf TextBox1.Text = Common.OperatePW(1, 0) Then
            Common.OperatePower = 4
        Else
            Common.OperatePower = 0
        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
