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

            .Items.Add(Keys.Alt.ToString)
            .Items.Add("Ctrl")
            .Items.Add("Shift")
            .Items.Add(Keys.Tab.ToString)
            .Items.Add(Keys.Space.ToString)
            .Items.Add("Enter")
            .Items.Add(Keys.Back.ToString)
            .Items.Add(Keys.F1.ToString)
            .Items.Add(Keys.F2.ToString)
            .Items.Add(Keys.F3.ToString)
            .Items.Add(Keys.F4.ToString)
            .Items.Add(Keys.F5.ToString)
            .Items.Add(Keys.F6.ToString)
            .Items.Add(Keys.F7.ToString)
            .Items.Add(Keys.F8.ToString)
            .Items.Add(Keys.F9.ToString)
            .Items.Add(Keys.F10.ToString)
            .Items.Add(Keys.F11.ToString)
            .Items.Add(Keys.F12.ToString)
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
            .Items.Add(Keys.A.ToString)
            .Items.Add(Keys.B.ToString)
            .Items.Add(Keys.C.ToString)
            .Items.Add(Keys.D.ToString)
            .Items.Add(Keys.E.ToString)
            .Items.Add(Keys.F.ToString)
            .Items.Add(Keys.G.ToString)
            .Items.Add(Keys.H.ToString)
            .Items.Add(Keys.I.ToString)
            .Items.Add(Keys.J.ToString)
            .Items.Add(Keys.K.ToString)
            .Items.Add(Keys.L.ToString)
            .Items.Add(Keys.M.ToString)
            .Items.Add(Keys.N.ToString)
            .Items.Add(Keys.O.ToString)
            .Items.Add(Keys.P.ToString)
            .Items.Add(Keys.Q.ToString)
            .Items.Add(Keys.R.ToString)
            .Items.Add(Keys.S.ToString)
            .Items.Add(Keys.T.ToString)
            .Items.Add(Keys.U.ToString)
            .Items.Add(Keys.V.ToString)
            .Items.Add(Keys.W.ToString)
            .Items.Add(Keys.X.ToString)
            .Items.Add(Keys.Y.ToString)
            .Items.Add(Keys.Z.ToString)
        End With

    End Sub


End Class
