' Each test makes its own Status table, points OLEDB_DATA_DIR at it, shows the real form and
' reads its grid and the grid drawn to a bitmap. The tests of this one class run one at a time.
Public Class FormTests

    ' Writes tImage.mdb with the rows (ID, showImage, statuseng) into a new folder and points
    ' OLEDB_DATA_DIR at that folder.
    Private Shared Sub MakeDatabase(ByVal ParamArray rows()() As Object)
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(Folder)
        Using Connection As New SqliteConnection("Data Source=" & IO.Path.Combine(Folder, "tImage.mdb"))
            Connection.Open()
            Call New SqliteCommand("CREATE TABLE Status (ID integer, showImage blob, statuseng text)", Connection).ExecuteNonQuery()
            For Each Row() As Object In rows
                Dim Command As New SqliteCommand("INSERT INTO Status VALUES (@ID, @showImage, @statuseng)", Connection)
                Command.Parameters.AddWithValue("@ID", Row(0))
                Command.Parameters.AddWithValue("@showImage", If(Row(1), DBNull.Value))
                Command.Parameters.AddWithValue("@statuseng", Row(2))
                Command.ExecuteNonQuery()
            Next
        End Using
        Environment.SetEnvironmentVariable("OLEDB_DATA_DIR", Folder)
    End Sub

    ' The bytes of a PNG picture of one colour.
    Private Shared Function Picture(ByVal colour As Color, ByVal size As Integer) As Byte()
        Using Bmp As New Bitmap(size, size), Stream As New IO.MemoryStream
            Graphics.FromImage(Bmp).Clear(colour)
            Bmp.Save(Stream, Imaging.ImageFormat.Png)
            Return Stream.ToArray()
        End Using
    End Function

    ' Shows the form on a thread of its own and hands its grid and the grid's drawing to check.
    ' A form still busy after a minute has opened an error box, which waits forever here.
    Private Shared Sub ShowForm(ByVal newForm As Func(Of Form), ByVal check As Action(Of C1FlexGrid, Bitmap))
        Dim Failure As Exception = Nothing
        Dim Worker As New Threading.Thread(
            Sub()
                Try
                    Using Shown As Form = newForm()
                        Shown.Show()
                        Dim Grid As C1FlexGrid = CType(Shown.Controls(0), C1FlexGrid)
                        Using Drawn As New Bitmap(Grid.Width, Grid.Height)
                            Grid.DrawToBitmap(Drawn, New Rectangle(0, 0, Grid.Width, Grid.Height))
                            check(Grid, Drawn)
                        End Using
                    End Using
                Catch ex As Exception
                    Failure = ex
                End Try
            End Sub) With {.IsBackground = True}
        Worker.SetApartmentState(Threading.ApartmentState.STA)
        Worker.Start()
        Assert.True(Worker.Join(60000), "the form opened an error box")
        If Failure IsNot Nothing Then Throw New Exception("the form's check failed", Failure)
    End Sub

    ' Draws the grid twice more and checks that each picture handed to it, but the last, is
    ' disposed by then: repaints must not pile up pictures.
    Private Shared Sub AssertRepaintsDisposePictures(ByVal grid As C1FlexGrid)
        Dim Pictures As New List(Of Image)
        AddHandler grid.OwnerDrawCell, Sub(sender, e) If e.Image IsNot Nothing Then Pictures.Add(e.Image)
        For Each Repaint As Integer In {1, 2}
            Using Drawn As New Bitmap(grid.Width, grid.Height)
                grid.DrawToBitmap(Drawn, New Rectangle(0, 0, grid.Width, grid.Height))
            End Using
        Next
        Assert.All(Pictures.Take(Pictures.Count - 1), Sub(Picture) Assert.Throws(Of ArgumentException)(Function() Picture.Width))
    End Sub

    <Fact>
    Public Sub Form1_BindsStatusAndStretchesEachPictureOverItsCell()
        Dim OleObject As New List(Of Byte)({21, 28})
        OleObject.AddRange(New Byte(75) {})
        OleObject.AddRange(Picture(Color.Red, 50))
        MakeDatabase({1, OleObject.ToArray(), "Open"}, {2, Picture(Color.Blue, 50), "Closed"})

        ShowForm(Function() New Prj_PictureColumn.Form1,
            Sub(Grid, Drawn)
                Assert.Equal(3, Grid.Rows.Count)
                Assert.Equal("Closed", Grid(2, 3))
                ' Column 2 spans x 190 to 290; header row 0 is 21 px tall and data rows 100.
                For Each Corner As Point In {New Point(193, 24), New Point(286, 24), New Point(193, 117), New Point(286, 117)}
                    Assert.Equal(Color.Red.ToArgb(), Drawn.GetPixel(Corner.X, Corner.Y).ToArgb())
                    Assert.Equal(Color.Blue.ToArgb(), Drawn.GetPixel(Corner.X, Corner.Y + 100).ToArgb())
                Next
                AssertRepaintsDisposePictures(Grid)
            End Sub)
    End Sub

    <Fact>
    Public Sub Form2_OrdersByIDCaptionsColumnsAndDrawsPictureAtItsOwnSize()
        MakeDatabase({2, Nothing, "Closed"}, {1, Picture(Color.Green, 20), "Open"})

        ShowForm(Function() New Prj_PictureColumn.Form2,
            Sub(Grid, Drawn)
                Assert.Equal({1L, 2L}, {Grid(1, 1), Grid(2, 1)})
                Assert.Equal({"ID", "Image", "Text"}, {Grid.Cols(1).Caption, Grid.Cols(2).Caption, Grid.Cols(3).Caption})
                ' Column 2 starts at x 360 and row 1 spans y 52 to 104: the 20 px picture stands
                ' at the left, centred up and down.
                Assert.Equal(Color.Green.ToArgb(), Drawn.GetPixel(362, 70).ToArgb())
                Assert.Equal(Color.Green.ToArgb(), Drawn.GetPixel(377, 85).ToArgb())
                Assert.NotEqual(Color.Green.ToArgb(), Drawn.GetPixel(385, 78).ToArgb())
                Assert.NotEqual(Color.Green.ToArgb(), Drawn.GetPixel(370, 60).ToArgb())
                AssertRepaintsDisposePictures(Grid)
            End Sub)
    End Sub

    <Fact>
    Public Sub NullOrNoPictureLeavesImageCellBlankWithoutErrorBox()
        MakeDatabase({1, Nothing, "None"}, {2, New Byte() {21, 28, 1, 2, 3}, "Header only"}, {3, New Byte() {1, 2, 3, 4}, "Not a picture"})
        Dim Blank As Integer = SystemColors.Window.ToArgb()

        ShowForm(Function() New Prj_PictureColumn.Form1,
            Sub(Grid, Drawn)
                Assert.Equal(4, Grid.Rows.Count)
                Assert.All({71, 171, 271}, Sub(Y) Assert.Equal(Blank, Drawn.GetPixel(240, Y).ToArgb()))
            End Sub)
        ShowForm(Function() New Prj_PictureColumn.Form2,
            Sub(Grid, Drawn)
                Assert.Equal(4, Grid.Rows.Count)
                Assert.All({78, 130, 182}, Sub(Y) Assert.Equal(Blank, Drawn.GetPixel(460, Y).ToArgb()))
            End Sub)
    End Sub
End Class
