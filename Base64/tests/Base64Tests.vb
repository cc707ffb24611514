' Needs an X display (the README's test command runs under xvfb-run): Mono's Windows Forms can't create a form without one.
Public Class Base64Tests

    ' The form as Sub Main creates it, shown so that Base64_Load fills the encoding list.
    Private Shared Function ShowForm() As Form
        Dim form As New Global.Base64.Base64
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Raises the Click event of the named button on the form, so that button's handler runs before
    ''' this call returns.
    ''' </summary>
    Private Shared Sub Press(ByVal form As Form, ByVal button As String)
        CType(form.Controls(button), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ToBase64UsesTheChosenEncoding()
        Using form As Form = ShowForm()
            form.Controls("tBox_Clear").Text = "A"
            Press(form, "btn_ToBase64")
            ' "QQ==" is the Base64 of the single byte 41, so the selection that Load leaves in the
            ' list must encode "A" as one byte.
            Assert.Equal("QQ==", form.Controls("tBox_Encoded").Text)

            ' "QQA=" is the Base64 of bytes 41 00, so with "UNICODE" chosen, "A" is expected to
            ' encode as two bytes, low byte first.
            CType(form.Controls("dd_Encoding"), ComboBox).SelectedItem = "UNICODE"
            Press(form, "btn_ToBase64")
            Assert.Equal("QQA=", form.Controls("tBox_Encoded").Text)
        End Using
    End Sub

    <Fact>
    Public Sub FromBase64GivesTheTextBackAndEmptyForEmpty()
        Using form As Form = ShowForm()
            ' Decoding uses the chosen encoding as well, so the bytes 41 00 come back as the one
            ' character "A".
            CType(form.Controls("dd_Encoding"), ComboBox).SelectedItem = "UNICODE"
            form.Controls("tBox_Encoded").Text = "QQA="
            Press(form, "btn_FromBase64")
            Assert.Equal("A", form.Controls("tBox_Clear").Text)

            ' An empty string decodes to zero bytes, so the clear box is expected to be emptied,
            ' not left as "A".
            form.Controls("tBox_Encoded").Text = ""
            Press(form, "btn_FromBase64")
            Assert.Equal("", form.Controls("tBox_Clear").Text)
        End Using
    End Sub

    <Fact>
    Public Sub FromBase64ShowsAMessageForTextThatIsNotBase64()
        Using form As Form = ShowForm()
            form.Controls("tBox_Clear").Text = "A"
            form.Controls("tBox_Encoded").Text = "not Base64!"
            ' Closes the message box that the click opens; the click returns once it is closed.
            Dim shown As Boolean = False
            ' This timer ticks on the UI thread and keeps ticking inside the message box's modal
            ' loop, which is what lets it close the box while the click is still running.
            Dim closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        For Each open As Form In Application.OpenForms
                                            ' Any open form other than the test's own is taken to
                                            ' be the message box.
                                            If open IsNot form Then shown = True : open.Close() : Exit For
                                        Next
                                    End Sub
            closer.Start()
            Press(form, "btn_FromBase64")
            closer.Stop()
            Assert.True(shown)
            ' A failed decode must leave the clear text untouched.
            Assert.Equal("A", form.Controls("tBox_Clear").Text)
        End Using
    End Sub

    <Fact>
    Public Sub EachClearButtonEmptiesItsBox()
        Using form As Form = ShowForm()
            form.Controls("tBox_Clear").Text = "A"
            form.Controls("tBox_Encoded").Text = "QQ=="
            Press(form, "btn_ClearClear")
            Assert.Equal("", form.Controls("tBox_Clear").Text)
            ' Each clear button empties only its own box.
            Assert.Equal("QQ==", form.Controls("tBox_Encoded").Text)
            Press(form, "btn_ClearEncoded")
            Assert.Equal("", form.Controls("tBox_Encoded").Text)
        End Using
    End Sub
End Class
