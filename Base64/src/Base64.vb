Imports System.Text


Public Class Base64

    <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Base64)

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Sub : btn_ToBase64_Click()
    'Meaning: Uses the ToBase64 function
    'Accepts: Sender & Event args.
    'Calls: ToBase64 function.
    'Sets the tBox_Encoded to the result of ToBase64(input As string, encoding As string) 
    Private Sub btn_ToBase64_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ToBase64.Click
        tBox_Encoded.Text = ToBase64(tBox_Clear.Text, dd_Encoding.SelectedItem)


    End Sub

    'Sub : btn_FromBase64_Click()
    'Meaning: Uses the FromBase64 function
    'Accepts: Sender & Event args.
    'Calls: FromBase64 function.
    'Sets the tBox_Clear to the result of FromBase64(input As string, encoding As string) 
    Private Sub btn_FromBase64_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_FromBase64.Click
        Try
            tBox_Clear.Text = FromBase64(tBox_Encoded.Text, dd_Encoding.SelectedItem)
        Catch ex As FormatException
            System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text)
        End Try

    End Sub

    'Function : ToBase64() AS String
    'Meaning: Returns string as Base64 encoded
    'Accepts: str [String]: Standard string
    'Accepts: Encoding [String]: Type of encoding Unicode or Default
    '         Defaults to Default.
    Public Function ToBase64(ByVal str As String, ByVal Encoding As String) As String
        Dim Bs() As Byte

        ' Nothing and "" both fail this test, so empty input skips conversion and the function
        ' returns Nothing, which shows as an empty box.
        If str > "" Then
            Select Case Encoding
                ' Case-sensitive match on the dropdown text; any other value, including "DEFAULT",
                ' falls through to the system code page.
                Case "UNICODE"
                    ' UTF-16 little-endian, two bytes per char: "A" gives "QQA=", while the
                    ' Default encoding gives "QQ==". Decode with the same choice.
                    Bs = System.Text.Encoding.Unicode.GetBytes(str)
                Case Else
                    Bs = System.Text.Encoding.Default.GetBytes(str)
            End Select
            Return Convert.ToBase64String(Bs)
        Else
        End If

    End Function

    'Function : FromBase64() AS String
    'Meaning: Returns string decoded from Base64
    'Accepts: str [String]: Base 64 encoded string
    'Accepts: Encoding [String]: Type of encoding Unicode or Default
    '         Defaults to Default.
    Public Function FromBase64(ByVal str As String, ByVal Encoding As String) As String
        Dim BA() As Byte

        If str > "" Then
            ' Throws FormatException when the text is not valid Base64; the click handler shows its message.
            BA = Convert.FromBase64String(str)
            ' to string
            Select Case Encoding
                Case "UNICODE"
                    Return System.Text.Encoding.Unicode.GetString(BA)
                Case Else
                    Return System.Text.Encoding.Default.GetString(BA)
            End Select
        Else
        End If

    End Function
    Private Sub Base64_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Sets the encoding type in the dropdown list.
        dd_Encoding.Items.Clear()
        ' These items must match the "UNICODE" case in ToBase64 and FromBase64.
        dd_Encoding.Items.Add("DEFAULT")
        dd_Encoding.Items.Add("UNICODE")
        ' Selecting an item up front keeps SelectedItem set before any conversion.
        dd_Encoding.SelectedIndex = 0

    End Sub

    'Sub: btn_ClearClear_Click
    'Meaning: Used to clear the content of the Clear TextBox.
    'Accepts: Standard
    'Calls: none
    'Emties the Clear TextBox
    Private Sub btn_ClearClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ClearClear.Click
        tBox_Clear.Text = ""
    End Sub

    'Sub: btn_ClearEncoded_Click
    'Meaning: Used to clear the content of the Encoded TextBox.
    'Accepts: Standard
    'Calls: none
    'Emties the Encoded TextBox
    Private Sub btn_ClearEncoded_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ClearEncoded.Click
        tBox_Encoded.Text = ""
    End Sub
End Class
