''' <summary>
''' The model file and the data check (FEM2Com).
''' </summary>
Public Class ModelFileTests

    <Fact>
    Public Sub WrittenFileReadsBackTheSameModel()
        Ui.Run(Sub()
                   ' A round trip: cant.dat is read, written to copy.dat and read again. X.ToArray
                   ' copies the coordinates before the reread.
                   DfileInputU(Data("cant.dat"))
                   DfileOutU(Data("copy.dat"))
                   Dim x0() As Single = X.ToArray(), nn(,) As Integer = NNelem
                   DfileInputU(Data("copy.dat"))
                   Assert.Equal({1, 13, 2, 3, 1, 1}, {Ntype, Npoint, Nelem, Nbound, Nmat, Nforce})
                   Assert.Equal(x0, X)
                   Assert.Equal(nn, NNelem)
                   Assert.Equal({0, 1, 6, 9}, Nrest)
                   Assert.Equal(200000.0F, DataMat(1, 1))
                   Assert.Equal(13, KPforce(1))
                   Assert.Equal(-100.0F, Force(1, 2))
               End Sub)
    End Sub

    <Fact>
    Public Sub DataCheckPassesTheModelAndListsItsMistakes()
        Ui.Run(Sub()
                   DfileInputU(Data("cant.dat"))
                   Dim num As Integer
                   DataCheck(0, num)
                   Assert.Equal(0, num)
                   ' Two mistakes: restraint 2 points at node 0, and node 13 is moved onto node
                   ' 12. num counts one for each, and both appear in the last message box.
                   Nrest(2) = 0
                   X(13) = X(12) : Y(13) = Y(12)
                   DataCheck(0, num)
                   Assert.Equal(2, num)
                   Assert.Contains("拘束番号 2の 節点番号 0は定義されていません！", Boxes.Last())
                   Assert.Contains("同じ座標位置", Boxes.Last())
               End Sub)
    End Sub

    ''' <summary>
    ''' An element node number outside 1..Npoint is listed, not a crash.
    ''' </summary>
    <Fact>
    Public Sub DataCheckListsAnUndefinedElementNode()
        Ui.Run(Sub()
                   DfileInputU(Data("cant.dat"))
                   ' Element 2's node becomes 99, past Npoint 13. DataCheck reports it as an
                   ' undefined node number.
                   NNelem(2, 3) = 99
                   Dim num As Integer
                   DataCheck(0, num)
                   Assert.True(num > 0)
                   Assert.Contains("節点番号 99は定義されていません！", Boxes.Last())
               End Sub)
    End Sub
End Class
