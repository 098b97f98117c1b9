Imports System.IO
Imports Xunit
Imports Utils

Public Class UtilsTests

    <Fact>
    Public Sub LimitClampsAtBothBounds()
        Assert.Equal(2.0, UMath.Limit(1.0, 2.0, 5.0))
        Assert.Equal(5.0, UMath.Limit(9.0, 2.0, 5.0))
        Assert.Equal(3.0, UMath.Limit(3.0, 2.0, 5.0))
    End Sub

    <Fact>
    Public Sub LinearRegressionIgnoresExtraYValues()
        ' y = 2x on the three x values; the fourth y has no x and is left out.
        Dim fit = UMath.LinearRegression({1.0, 2.0, 3.0}, {2.0, 4.0, 6.0, 100.0})
        Assert.Equal(0.0, fit.Item1, 9)
        Assert.Equal(2.0, fit.Item2, 9)
    End Sub

    <Fact>
    Public Sub LegalizeNameReplacesIllegalCharacters()
        Assert.Equal("set_1_a", UFile.LegalizeName("set/1" & ChrW(0) & "a", "_"c))
    End Sub

    ''' <summary>The build puts the Help menu's documents beside the executable, where DisplayDataPdf opens them (it
    ''' can't run under Mono itself: Mono has no System.Deployment).</summary>
    <Fact>
    Public Sub HelpDocumentsLieBesideTheExecutable()
        For Each pdf In {"DataExport.pdf", "CytoClusEquations.pdf", "MoreInFocus.pdf"}
            Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, pdf)), pdf)
        Next
    End Sub

    Private Shared Sub CollectPlaced(n As ImagePacking.BlockInfo, placed As List(Of ImagePacking.BlockInfo))
        If n Is Nothing OrElse Not n.Used Then Return
        If n.Image IsNot Nothing Then placed.Add(n)
        CollectPlaced(n.Right, placed)
        CollectPlaced(n.Down, placed)
    End Sub

    <Theory>
    <InlineData(-1)>
    <InlineData(60)>
    Public Sub PackingPlacesImagesWithoutOverlapAndDrawsThem(targetWidth As Integer)
        Dim colors = {Color.Red, Color.Lime, Color.Blue, Color.Yellow, Color.Magenta, Color.Cyan}
        Dim sizes = {New Size(40, 30), New Size(30, 40), New Size(35, 12), New Size(20, 20), New Size(25, 10), New Size(8, 15)}
        Dim images As New List(Of Image)
        For i = 0 To sizes.Length - 1
            Dim bmp As New Bitmap(sizes(i).Width, sizes(i).Height)
            Using g = Graphics.FromImage(bmp)
                g.Clear(colors(i))
            End Using
            images.Add(bmp)
        Next

        Dim root = ImagePacking.GeneratePacking(images, targetWidth)
        Dim placed As New List(Of ImagePacking.BlockInfo)
        CollectPlaced(root, placed)
        Assert.Equal(images.Count, placed.Count)
        If targetWidth > 0 Then Assert.Equal(targetWidth, root.Width)
        Dim rects = placed.Select(Function(n) New Rectangle(n.X, n.Y, n.Image.Width, n.Image.Height)).ToList()
        For i = 0 To rects.Count - 1
            Assert.True(New Rectangle(0, 0, root.Width, root.Height).Contains(rects(i)))
            For j = i + 1 To rects.Count - 1
                Assert.False(rects(i).IntersectsWith(rects(j)), $"{rects(i)} overlaps {rects(j)}")
            Next
        Next

        Dim result As New Bitmap(root.Width, root.Height, Imaging.PixelFormat.Format24bppRgb)
        ImagePacking.DrawNodes(result, root)
        For Each n In placed
            Dim expected = colors(images.IndexOf(n.Image))
            For Each p In {New Point(n.X, n.Y), New Point(n.X + n.Image.Width - 1, n.Y + n.Image.Height - 1)}
                Assert.Equal(expected.ToArgb(), result.GetPixel(p.X, p.Y).ToArgb())
            Next
        Next
    End Sub

    <Fact>
    Public Sub FileRenamerReplacesOnlyOnDone()
        Dim target = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim write = Sub(text As String, done As Boolean)
                        Using r As New FileRenamer(target)
                            Dim bytes = System.Text.Encoding.UTF8.GetBytes(text)
                            r.Stream.Write(bytes, 0, bytes.Length)
                            If done Then r.Done()
                        End Using
                    End Sub
        Try
            write("first", True)
            Assert.Equal("first", File.ReadAllText(target))
            write("second", True)
            Assert.Equal("second", File.ReadAllText(target))
            write("third", False)
            Assert.Equal("second", File.ReadAllText(target))
            Assert.Single(Directory.GetFiles(Path.GetDirectoryName(target), Path.GetFileName(target) & "*"))
        Finally
            File.Delete(target)
        End Try
    End Sub

End Class
