''' <summary>
''' Loads a database table into a grid and draws the stored bytes of column 2 as pictures. Load
''' fills a DataSet through an OleDb adapter, binds its first table, sizes rows and columns, then
''' turns on owner drawing; from then on OwnerDrawCell converts each picture cell's bytes through
''' GetImageFromByteArray. CellImage is the only shared state, holding one image at a time. Every
''' method reports exceptions in a message box instead of rethrowing.
''' </summary>
Public Class Form1
    ' The picture last handed to the grid. The grid has drawn it by the time it asks for the
    ' next cell's picture, which disposes it.
    Private CellImage As System.Drawing.Image


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim ConnectionStr As String
            ConnectionStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\temp\tImage.mdb;User Id=admin;Password=;"

            Dim SqlStr As String
            SqlStr = "Select ID, showImage, statuseng from Status"

            Dim OleDbDataSet As DataSet
            Dim OleDbDataAdapter As New OleDb.OleDbDataAdapter(SqlStr, ConnectionStr)
            OleDbDataSet = New Data.DataSet
            OleDbDataAdapter.Fill(OleDbDataSet)

            C1FlexGrid1.DataSource = OleDbDataSet.Tables(0)
            ' Data rows default to 100 pixels high so pictures have room; only header row 0 is set
            ' back to 21.
            C1FlexGrid1.Rows.DefaultSize = 100
            C1FlexGrid1.Rows(0).HeightDisplay = 21

            C1FlexGrid1.Cols(2).WidthDisplay = 100

            C1FlexGrid1.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Catch ex As Exception
            MsgBox("Error 'Form1_Load' : " & vbCrLf & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Sub C1FlexGrid1_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles C1FlexGrid1.OwnerDrawCell
        Try
            ' Column 2 is showImage because column 0 is the grid's fixed column; row 0 is the
            ' header.
            If e.Col.Equals(2) AndAlso e.Row > 0 Then
                If CellImage IsNot Nothing Then CellImage.Dispose()
                ' A cell that is not a byte array, such as a database null, gives Nothing here, so
                ' no picture is drawn.
                CellImage = GetImageFromByteArray(TryCast(C1FlexGrid1.Item(e.Row, e.Col), Byte()))
                e.Image = CellImage
                e.Style.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.Stretch
                e.Style.Display = C1.Win.C1FlexGrid.DisplayEnum.ImageOnly
            End If
        Catch ex As Exception
            MsgBox("Error 'C1FlexGrid1_OwnerDrawCell' : " & vbCrLf & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Function GetImageFromByteArray(ByVal picData() As Byte) As System.Drawing.Image
        Dim bmp As System.Drawing.Image

        Try
            If picData Is Nothing Then
                Return Nothing
            Else
                Dim offset As Integer = 0

                ' Arrays that start with 21, 28 have their first 78 bytes skipped.
                If (picData(0) = 21 AndAlso picData(1) = 28) Then
                    offset = 78
                End If

                bmp = Nothing

                Dim ms As System.IO.MemoryStream

                Try
                    ms = New System.IO.MemoryStream(picData, offset, picData.Length - offset)
                    bmp = System.Drawing.Image.FromStream(ms)

                Catch


                End Try

                ' bmp stays Nothing when FromStream rejects the bytes, because the inner Catch
                ' swallows that error.
                Return bmp
            End If
        Catch ex As Exception
            MsgBox("Error 'GetImageFromByteArray' : " & vbCrLf & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Function

    Private Function GetConnectionString() As String
        Dim strDirectory As String
        Dim strConnectionString As String

        Try
            strDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) _
           & "\ComponentOne Samples\Common"
            strConnectionString = "provider=microsoft.jet.oledb.4.0;" _
                               & "data source=C:\temp\tImage.mdb;"

            GetConnectionString = String.Format(strConnectionString, strDirectory)
        Catch ex As Exception
            MsgBox("Error 'GetConnectionString' : " & vbCrLf & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Function

End Class
