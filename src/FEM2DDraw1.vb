''' <summary>
''' Chooses what FEM2DDraw2 sets for the element picked by a right-click (KDrawDatMod = 0) or for
''' the Ctrl-dragged area (KDrawDatMod = 1, the area in model coordinates in Xmouse and Ymouse).
''' </summary>
Public Class FEM2DDraw1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim nb, k1, k2 As Integer

        KmouseDset = 0
        If RadioButton1.Checked Then
            KmouseDset = 1
        ElseIf RadioButton2.Checked Then
            KmouseDset = 2
        ElseIf RadioButton3.Checked Then
            KmouseDset = 3
        ElseIf RadioButton4.Checked Then
            KmouseDset = 4
        ElseIf RadioButton5.Checked Then
            KmouseDset = 5
        ElseIf RadioButton6.Checked Then
            KmouseDset = 6
        End If
        If KmouseDset = 0 Then
            MsgBox("データの種類を選択してください。", 0, "データ選択エラー")
            Exit Sub
        End If
        ' In bulk mode the editor's routines read the picked nodes (KAppPoint), outer sides
        ' (KAppSide) or elements (KdrawElem).
        If KDrawDatMod = 1 Then
            If KmouseDset = 1 Or (KmouseDset = 4 And Ntype = 3) Then
                ' ElemSearch2 takes its range ByRef, and the drawing loops over KE1..KE2.
                k1 = KE1
                k2 = KE2
                Call ElemSearch2(k1, k2, X, Y)
                If k1 < 1 Then
                    MsgBox("選択範囲に要素がありません！", vbOKOnly, "操作エラー")
                    Exit Sub
                End If
            ElseIf KmouseDset = 4 Then
                Call ElemSearch3(KE1, KE2, nb)
                If nb = 0 Then
                    MsgBox("選択範囲に外周の辺がありません！", vbOKOnly, "操作エラー")
                    Exit Sub
                End If
            Else
                Call PointSearch(nb)
                If nb = 0 Then
                    MsgBox("選択範囲に節点がありません！", vbOKOnly, "操作エラー")
                    Exit Sub
                End If
            End If
        End If
        Dim f As New FEM2DDraw2
        f.ShowDialog()
        f.Dispose()
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
