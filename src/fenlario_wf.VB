Imports System.Windows.Forms

Public Class fenlario_wf

    Public Shared Function fdrVerifySave(ByVal blnUnSaved As Boolean, ByVal strTitle As String) As DialogResult

        If blnUnSaved = True Then
            fdrVerifySave = MessageBox.Show("データが保存されていません。" & vbCrLf & "保存しますか。", strTitle, MessageBoxButtons.YesNoCancel)
        Else
            fdrVerifySave = Windows.Forms.DialogResult.No
        End If
    End Function

    Public Shared Sub pAddKeyList(ByVal cmb As ComboBox)

        With cmb

            .Items.Clear()
            .Items.Add("なし")
            .Items.Add("左クリック")
            .Items.Add("右クリック")

            '// definded in System.Windows.Forms.Keys

            .Items.Add(CType(Keys.Alt, Keys).ToString)
            .Items.Add("Ctrl")
            .Items.Add("Shift")
            .Items.Add(CType(Keys.Tab, Keys).ToString)
            .Items.Add(CType(Keys.Space, Keys).ToString)
            .Items.Add("Enter")
            .Items.Add(CType(Keys.Back, Keys).ToString)
            .Items.Add(CType(Keys.F1, Keys).ToString)
            .Items.Add(CType(Keys.F2, Keys).ToString)
            .Items.Add(CType(Keys.F3, Keys).ToString)
            .Items.Add(CType(Keys.F4, Keys).ToString)
            .Items.Add(CType(Keys.F5, Keys).ToString)
            .Items.Add(CType(Keys.F6, Keys).ToString)
            .Items.Add(CType(Keys.F7, Keys).ToString)
            .Items.Add(CType(Keys.F8, Keys).ToString)
            .Items.Add(CType(Keys.F9, Keys).ToString)
            .Items.Add(CType(Keys.F10, Keys).ToString)
            .Items.Add(CType(Keys.F11, Keys).ToString)
            .Items.Add(CType(Keys.F12, Keys).ToString)
            .Items.Add("1")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
            .Items.Add("6")
            .Items.Add("7")
            .Items.Add("8")
            .Items.Add("9")
            .Items.Add("0")
            .Items.Add(CType(Keys.A, Keys).ToString)
            .Items.Add(CType(Keys.B, Keys).ToString)
            .Items.Add(CType(Keys.C, Keys).ToString)
            .Items.Add(CType(Keys.D, Keys).ToString)
            .Items.Add(CType(Keys.E, Keys).ToString)
            .Items.Add(CType(Keys.F, Keys).ToString)
            .Items.Add(CType(Keys.G, Keys).ToString)
            .Items.Add(CType(Keys.H, Keys).ToString)
            .Items.Add(CType(Keys.I, Keys).ToString)
            .Items.Add(CType(Keys.J, Keys).ToString)
            .Items.Add(CType(Keys.K, Keys).ToString)
            .Items.Add(CType(Keys.L, Keys).ToString)
            .Items.Add(CType(Keys.M, Keys).ToString)
            .Items.Add(CType(Keys.N, Keys).ToString)
            .Items.Add(CType(Keys.O, Keys).ToString)
            .Items.Add(CType(Keys.P, Keys).ToString)
            .Items.Add(CType(Keys.Q, Keys).ToString)
            .Items.Add(CType(Keys.R, Keys).ToString)
            .Items.Add(CType(Keys.S, Keys).ToString)
            .Items.Add(CType(Keys.T, Keys).ToString)
            .Items.Add(CType(Keys.U, Keys).ToString)
            .Items.Add(CType(Keys.V, Keys).ToString)
            .Items.Add(CType(Keys.W, Keys).ToString)
            .Items.Add(CType(Keys.X, Keys).ToString)
            .Items.Add(CType(Keys.Y, Keys).ToString)
            .Items.Add(CType(Keys.Z, Keys).ToString)
        End With

    End Sub


End Class
