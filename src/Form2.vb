' Fills a grid from the status table of a Jet database and draws the stored bytes of column 2 as
' pictures. Form2_Load calls DGLaden, which clears the grid, fills a DataSet table, binds it, sets
' column captions and widths, and finally attaches the owner-draw handler. That handler turns each
' picture cell's bytes into an Image through GetImageFromByteArray and keeps it in CellImage so
' the previous one can be disposed.
Imports System.Drawing

Imports C1.Win.C1FlexGrid

Imports System.Data
Imports System.Data.OleDb

Imports System.IO

Public Class Form2

    Private SqlStr As String = ""
    Private OleDbdataSet As DataSet
    ' The picture last handed to the grid. The grid has drawn it by the time it asks for the
    ' next cell's picture, which disposes it.
    Private CellImage As Image

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            DGLaden()

        Catch ex As Exception
            MsgBox("Error 'Form2_Load' : " & vbCrLf & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub DGLaden()
        Try
            C1FlexGrid1.DataSource = Nothing
            ' Removing rows 1 onward leaves only the fixed header row; with just the header
            ' present the count is zero and nothing is removed.
            C1FlexGrid1.Rows.RemoveRange(1, C1FlexGrid1.Rows.Count - 1)

            SqlStr = "SELECT ID, showImage, statuseng" & _
                       " FROM status" & _
                       " ORDER BY ID"

            Dim Constr As String

            Constr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\temp\tImage.mdb;User Id=admin;Password=;"

            Dim dataAdapter As OleDb.OleDbDataAdapter
            dataAdapter = New OleDb.OleDbDataAdapter(SqlStr, Constr)
            OleDbdataSet = New DataSet
            dataAdapter.Fill(OleDbdataSet, "IListe")  'in table oleDbDataSet.Tables("IListe")

            Dim dt As DataTable
            dt = OleDbdataSet.Tables("IListe")

            '---- Data Binding ----
            C1FlexGrid1.DataSource = dt

            ' Column 0 is the grid's fixed column, so the query's three fields sit in columns 1 to
            ' 3.
            With C1FlexGrid1
                .Cols(1).Caption = "ID"
                .Cols(1).Width = 100
                .Cols(2).Caption = "Image"
                .Cols(2).WidthDisplay = 200
                .Cols(3).Caption = "Text"
                .Cols(3).Width = 180
            End With
            C1FlexGrid1.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
            ' The handler has no Handles clause, so it is attached here, after binding and with
            ' owner drawing already on.
            AddHandler C1FlexGrid1.OwnerDrawCell, AddressOf C1FlexGrid1_OwnerDrawCell

        Catch ex As Exception
            MsgBox("Error 'DGLaden' : " & vbCrLf & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub C1FlexGrid1_OwnerDrawCell(sender As Object, e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs)
        Try
            If e.Col.Equals(2) AndAlso e.Row > 0 Then
                If CellImage IsNot Nothing Then CellImage.Dispose()
                ' TryCast gives Nothing for a non-byte cell such as a database null, leaving the
                ' cell without a picture.
                CellImage = GetImageFromByteArray(TryCast(C1FlexGrid1.Item(e.Row, e.Col), Byte()))
                e.Image = CellImage
                e.Style.Display = C1.Win.C1FlexGrid.DisplayEnum.ImageOnly
            End If
        Catch ex As Exception
            MsgBox("Error 'C1FlexGrid1_OwnerDrawCell' : " & vbCrLf & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Function GetImageFromByteArray(picData() As Byte) As System.Drawing.Image
        Dim bmp As Image
        Try
            If picData Is Nothing Then
                Return Nothing
            Else
                Dim offset As Integer = 0

                'skip the header stored at the start of the array
                If (picData(0) = 21 AndAlso picData(1) = 28) Then offset = 78

                bmp = Nothing

                Dim ms As MemoryStream
                Try
                    ' The stream stays open because the image keeps reading it.
                    ms = New MemoryStream(picData, offset, picData.Length - offset)
                    bmp = Image.FromStream(ms)

                Catch

                End Try

                Return bmp
            End If
        Catch ex As Exception
            MsgBox("Error 'GetImageFromByteArray' : " & vbCrLf & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Function

End Class
