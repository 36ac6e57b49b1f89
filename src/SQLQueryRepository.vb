Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Drawing

''' <summary>
''' Shared helpers for saving uploaded images to disk and for running SQL against SQL Server. Each
''' data method gets a connection string from ConnectionHelper.GetConnectionString and opens its own
''' connection inside Using blocks, so no connection or transaction is shared between calls.
''' </summary>
Public Class SQLQueryRepository

    ''' <summary>
    ''' Decodes the upload with System.Drawing, writes it as a JPEG under a fresh name in the fixed
    ''' folder, and returns only the file name, not the full path, so callers must join it with that
    ''' folder themselves. An upload that cannot be decoded makes Image.FromStream throw before any
    ''' file is written.
    ''' </summary>
    Public Shared Function SaveImage(ByVal imageFile As HttpPostedFileBase) As String
        Dim destinationPath As String = "C:\IMG_EPI"
        ' A new GUID per call keeps concurrent uploads from overwriting each other. The extension
        ' is always .jpg because both branches below encode JPEG whatever the source format was.
        Dim fileName As String = Guid.NewGuid().ToString() & ".jpg"
        Dim filePath As String = Path.Combine(destinationPath, fileName)

        Using image As Image = Image.FromStream(imageFile.InputStream)
            Dim maxFileSizeKB As Integer = 1024 ' Tamanho máximo em KB que você deseja
            ' The test uses the uploaded byte count, not the size of the JPEG that will be
            ' produced. For example, a 1.5 MB PNG (1,572,864 > 1,048,576 bytes) goes to
            ' CompressImage, while a 900 KB upload is re-encoded directly even if the JPEG output
            ' ends up larger.
            If imageFile.ContentLength > maxFileSizeKB * 1024 Then
                CompressImage(image, filePath, maxFileSizeKB)
            Else
                ' This plain Save uses the encoder's default quality, unlike the quality-80
                ' encoding in CompressImage.
                image.Save(filePath, ImageFormat.Jpeg)
            End If
        End Using

        Return fileName
    End Function

    ''' <summary>
    ''' Encodes at quality 80 into memory and halves the dimensions until the encoded bytes fit
    ''' within maxFileSizeKB. Only then is the file written, so the disk receives a single write of
    ''' the final result.
    ''' </summary>
    Private Shared Sub CompressImage(ByVal image As Image, ByVal outputPath As String, ByVal maxFileSizeKB As Integer)
        ' The L suffix makes the quality a Long, which selects the Int64 overload of the
        ' EncoderParameter constructor.
        Dim qualityParam As New EncoderParameter(Imaging.Encoder.Quality, 80L)
        Dim encoderParams As New EncoderParameters(1)
        encoderParams.Param(0) = qualityParam

        Using stream As New MemoryStream()
            ' GetEncoderInfo returns Nothing when no installed encoder matches JPEG.
            Dim jpgEncoder As ImageCodecInfo = GetEncoderInfo(ImageFormat.Jpeg)

            ' The first attempt keeps the full resolution. If it already fits, the loop never runs
            ' and the original dimensions are written.
            image.Save(stream, jpgEncoder, encoderParams)

            Dim currentImage As Image = image
            ' Each pass halves both sides, which cuts the pixel count to about a quarter:
            ' 4000x3000 becomes 2000x1500, then 1000x750. CInt uses banker's rounding, so 5x3
            ' becomes 2x2. A 1-pixel side becomes 0, and New Bitmap then throws ArgumentException,
            ' so a limit that cannot be reached ends in an exception.
            Do While stream.Length > maxFileSizeKB * 1024
                Dim newWidth As Integer = CInt(currentImage.Width * 0.5)
                Dim newHeight As Integer = CInt(currentImage.Height * 0.5)

                Dim resizedImage As New Bitmap(newWidth, newHeight)
                Using graphics As Graphics = Graphics.FromImage(resizedImage)
                    graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                    graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                    ' Drawing from currentImage, the previous step rather than the original, means
                    ' each pass resamples the last result.
                    graphics.DrawImage(currentImage, New Rectangle(0, 0, newWidth, newHeight))
                End Using

                ' Emptying the stream discards the previous attempt, so the loop test measures
                ' only the newest encoding.
                stream.SetLength(0) ' Limpar o stream de memória
                resizedImage.Save(stream, jpgEncoder, encoderParams)

                ' The original image belongs to SaveImage's Using block, so only intermediate
                ' bitmaps are disposed here. Each one is disposed only after the next has been
                ' drawn from it.
                If currentImage IsNot image Then currentImage.Dispose()
                currentImage = resizedImage
            Loop
            ' Disposes the last resized bitmap; its bytes are already in the stream.
            If currentImage IsNot image Then currentImage.Dispose()

            Using fileStream As New FileStream(outputPath, FileMode.Create)
                ' WriteTo copies the whole buffer regardless of Position, which sits at the end
                ' after Save.
                stream.WriteTo(fileStream)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Searches the installed encoders linearly by FormatID GUID and returns Nothing when none
    ''' matches.
    ''' </summary>
    Private Shared Function GetEncoderInfo(ByVal format As ImageFormat) As ImageCodecInfo
        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()

        For Each codec As ImageCodecInfo In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Puts "_compressed.jpg" after the bare file name in the same directory, e.g. C:\x\a.png
    ''' becomes C:\x\a_compressed.jpg. Unlike the other members it is an instance method, so it
    ''' needs an instance to be called.
    ''' </summary>
    Private Function GetCompressedImagePath(ByVal imagePath As String) As String
        Dim directory As String = Path.GetDirectoryName(imagePath)
        Dim fileName As String = Path.GetFileNameWithoutExtension(imagePath)
        Dim compressedImagePath As String = String.Format("{0}_compressed.jpg", fileName)

        Return Path.Combine(directory, compressedImagePath)
    End Function

    ''' <summary>
    ''' Runs the given SQL text as-is and reads every row into memory before the connection closes.
    ''' Each row becomes an Object() of column values in column order, and the result is an array of
    ''' those row arrays, or an empty array when there are no rows. NULL columns arrive as
    ''' DBNull.Value.
    ''' </summary>
    Public Shared Function getCustomDataFromSQL(ByVal queryText As String) As Object()
        Dim connectionString As String = ConnectionHelper.GetConnectionString()
        Dim dataList As New List(Of Object)

        ' Create a SqlConnection and SqlCommand
        Using connection As New SqlConnection(connectionString)
            Using command As New SqlCommand(queryText, connection)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Create an array to hold the row data
                        Dim rowValues(reader.FieldCount - 1) As Object
                        For i As Integer = 0 To reader.FieldCount - 1
                            rowValues(i) = reader.GetValue(i)
                        Next
                        ' Add the row data array to the list
                        dataList.Add(rowValues)
                    End While
                End Using
            End Using
        End Using

        ' Return the result as an array
        Return dataList.ToArray()
    End Function

    ''' <summary>
    ''' The query is built as "SELECT * FROM " plus the table plus a space plus parameters, so
    ''' parameters carries any trailing clause, e.g. ("tbl_X", "WHERE intId = 3"). Rows come back in
    ''' the same array-of-arrays shape as getCustomDataFromSQL.
    ''' </summary>
    Public Shared Function getAllDataFromTable(ByVal table As String, ByVal parameters As String) As Object()
        Try
            Dim connectionString As String = ConnectionHelper.GetConnectionString()
            Dim rawQuery As String = "SELECT * FROM " & table & " " & parameters
            Dim dataList As New List(Of Object)

            ' Create a SqlConnection and SqlCommand
            Using connection As New SqlConnection(connectionString)
                Using command As New SqlCommand(rawQuery, connection)
                    connection.Open()
                    Using reader As SqlDataReader = command.ExecuteReader()
                        While reader.Read()
                            ' Create an array to hold the row data
                            Dim rowValues(reader.FieldCount - 1) As Object
                            For i As Integer = 0 To reader.FieldCount - 1
                                rowValues(i) = reader.GetValue(i)
                            Next
                            ' Add the row data array to the list
                            dataList.Add(rowValues)
                        End While
                    End Using
                End Using
            End Using

            ' Return the result as an array
            Return dataList.ToArray()
        Catch ex As Exception
            ' For tbl_Empresas, any failure returns a single row holding one placeholder string,
            ' so callers get one column instead of the table's real columns. For every other
            ' table, Throw rethrows the exception with its original stack trace.
            If table = "tbl_Empresas" Then
                Return New List(Of Object) From {New Object() {"Sem Empresa Atribuida"}}.ToArray()

            End If
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the same array of row arrays as getAllDataFromTable, typed as Object, without its
    ''' exception handling. The caller picks out the row it needs, and an empty array comes back
    ''' when nothing matches.
    ''' </summary>
    Public Shared Function getOneRowFromTable(ByVal table As String, ByVal parameters As String) As Object
        Dim connectionString As String = ConnectionHelper.GetConnectionString()
        Dim rawQuery As String = "SELECT * FROM " & table & " " & parameters
        Dim dataList As New List(Of Object)

        ' Create a SqlConnection and SqlCommand
        Using connection As New SqlConnection(connectionString)
            Using command As New SqlCommand(rawQuery, connection)
                connection.Open()
                Using reader As SqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        ' Create an array to hold the row data
                        Dim rowValues(reader.FieldCount - 1) As Object
                        For i As Integer = 0 To reader.FieldCount - 1
                            rowValues(i) = reader.GetValue(i)
                        Next
                        ' Add the row data array to the list
                        dataList.Add(rowValues)
                    End While
                End Using
            End Using
        End Using

        ' Return the result as an array
        Return dataList.ToArray()
    End Function

    Public Shared Sub updateRow(Of T)(ByVal tableName As String, ByVal updatedValues As Dictionary(Of String, Object), ByVal idColumnName As String, ByVal idValue As Integer)
        Dim connectionString As String = ConnectionHelper.GetConnectionString()
        Dim columnValuesBuilder As New StringBuilder()

        ' Build the dynamic SQL query to update multiple columns
        columnValuesBuilder.Append("UPDATE ")
        columnValuesBuilder.Append(tableName)
        columnValuesBuilder.Append(" SET ")

        Dim columnValuesList As New List(Of SqlParameter)()

        For Each kvp As KeyValuePair(Of String, Object) In updatedValues
            Dim columnName As String = kvp.Key
            Dim newValue As Object = kvp.Value

            ' Exclude the ID column from the update
            If Not columnName.ToLower() = idColumnName.ToLower() Then
                columnValuesBuilder.Append(columnName)
                columnValuesBuilder.Append(" = @")
                columnValuesBuilder.Append(columnName)
                columnValuesBuilder.Append(", ")

                ' Columns whose names start with "bit" become Boolean according to whether the
                ' value's text contains a comma: "x,y" gives True and "x" gives False. A value
                ' that is already Boolean also becomes False, because CStr yields "True" or
                ' "False".
                If columnName.StartsWith("bit", StringComparison.OrdinalIgnoreCase) Then
                    If CStr(newValue).Contains(",") Then
                        newValue = True
                    Else : newValue = False
                    End If
                End If

                ' When the value is a T and T exposes a Value property, the parameter receives
                ' that property's value. It is read by reflection from the value's runtime type.
                If TypeOf newValue Is T AndAlso GetType(T).GetProperty("Value") IsNot Nothing Then
                    Dim actualValue As Object = newValue.GetType().GetProperty("Value").GetValue(newValue)
                    columnValuesList.Add(New SqlParameter(String.Format("@{0}", columnName), actualValue))
                Else
                    columnValuesList.Add(New SqlParameter(String.Format("@{0}", columnName), newValue))
                End If
            End If
        Next

        ' Removes the trailing ", " left by the last column.
        columnValuesBuilder.Remove(columnValuesBuilder.Length - 2, 2) ' Remove the trailing comma and space
        columnValuesBuilder.Append(" WHERE ")
        columnValuesBuilder.Append(idColumnName)
        columnValuesBuilder.Append(" = @Id")

        ' Ensure the ID parameter is only added once
        columnValuesList.RemoveAll(Function(p) p.ParameterName = "@Id")
        ' Add the ID parameter only once at the end
        columnValuesList.Add(New SqlParameter("@Id", idValue))

        Dim rawQuery As String = columnValuesBuilder.ToString()

        ' Create a SqlConnection and SqlCommand
        Using connection As New SqlConnection(connectionString)
            Using command As New SqlCommand(rawQuery, connection)
                ' SqlParameter(name, value) infers the SQL type from each value's runtime type.
                command.Parameters.AddRange(columnValuesList.ToArray())

                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Shared Sub addRow(ByVal tableName As String, ByVal columnValues As Dictionary(Of String, Object))
        Dim connectionString As String = ConnectionHelper.GetConnectionString()
        Dim columnValuesBuilder As New StringBuilder()
        Dim parameterNames As New List(Of String)()

        ' Build the dynamic SQL query to insert values into different columns
        columnValuesBuilder.Append("INSERT INTO ")
        columnValuesBuilder.Append(tableName)
        columnValuesBuilder.Append(" (")

        For Each kvp As KeyValuePair(Of String, Object) In columnValues
            Dim columnName As String = kvp.Key
            Dim columnValue As Object = kvp.Value

            If columnName.ToLower = "intid" Then
            Else
                columnValuesBuilder.Append(columnName)
                columnValuesBuilder.Append(", ")
                parameterNames.Add(String.Format("@{0}", columnName))
            End If
        Next

        ' Trims the trailing ", " after the column list; the same trim is applied after the
        ' parameter list.
        columnValuesBuilder.Remove(columnValuesBuilder.Length - 2, 2) ' Remove the trailing comma and space
        columnValuesBuilder.Append(") VALUES (")

        For Each parameterName As String In parameterNames
            columnValuesBuilder.Append(parameterName)
            columnValuesBuilder.Append(", ")
        Next

        columnValuesBuilder.Remove(columnValuesBuilder.Length - 2, 2) ' Remove the trailing comma and space
        columnValuesBuilder.Append(")")

        Dim rawQuery As String = columnValuesBuilder.ToString()

        ' Create a SqlConnection and SqlCommand
        Using connection As New SqlConnection(connectionString)
            Using command As New SqlCommand(rawQuery, connection)
                ' Add parameters and values
                For Each parameterName As String In parameterNames
                    ' Recovers the dictionary key by dropping the "@". The key always exists
                    ' because parameterNames was built from this same dictionary.
                    Dim columnName As String = parameterName.Substring(1) ' Remove the "@" symbol

                    Dim columnValue As Object = columnValues(columnName)

                    ' Applies the same comma-to-Boolean rule as updateRow.
                    If columnName.StartsWith("bit", StringComparison.OrdinalIgnoreCase) Then
                        If CStr(columnValue).Contains(",") Then
                            columnValue = True
                        Else : columnValue = False
                        End If
                    End If

                    ' AddWithValue infers the SQL type from the value's runtime type.
                    command.Parameters.AddWithValue(parameterName, columnValue)
                Next

                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Executes the given non-query text on a fresh connection and ignores the affected-row count.
    ''' </summary>
    Public Shared Sub addRowCustom(ByVal query As String)
        Dim connectionString As String = ConnectionHelper.GetConnectionString()

        ' Create a SqlConnection and SqlCommand
        Using connection As New SqlConnection(connectionString)
            Using command As New SqlCommand(query, connection)
                connection.Open()
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Appends SELECT SCOPE_IDENTITY() so the batch reports the identity generated in the same
    ''' scope. ExecuteScalar reads the first column of the first row of the first result set, so if
    ''' the query itself returns rows, that value is read instead. When no identity was generated,
    ''' the result is DBNull and Convert.ToInt32 throws.
    ''' </summary>
    Public Shared Function addRowCustomAndReturnID(ByVal query As String) As Integer
        Dim connectionString As String = ConnectionHelper.GetConnectionString()
        Dim rawQueryBuilder As New StringBuilder()
        rawQueryBuilder.Append(query)
        rawQueryBuilder.AppendLine("; SELECT SCOPE_IDENTITY();") ' SQL to get the inserted row's ID

        ' The -1 is either overwritten or never returned, because a failed execute or conversion
        ' throws before the Return.
        Dim insertedRowId As Integer = -1 ' Initialize ID value

        Dim rawQuery As String = rawQueryBuilder.ToString()

        ' Create a SqlConnection and SqlCommand
        Using connection As New SqlConnection(connectionString)
            Using command As New SqlCommand(rawQuery, connection)
                connection.Open()

                ' Execute the query and get the inserted ID
                insertedRowId = Convert.ToInt32(command.ExecuteScalar())
            End Using
        End Using

        Return insertedRowId
    End Function

    ''' <summary>
    ''' Marks the row with bitEliminado = 1 instead of removing it. The row stays in the table, so
    ''' getAllDataFromTable still returns it unless parameters filter on that column. An id that
    ''' matches nothing changes nothing and raises no error.
    ''' </summary>
    Public Shared Sub deleteRow(ByVal tableName As String, ByVal idColumnName As String, ByVal idValue As Integer)
        Dim connectionString As String = ConnectionHelper.GetConnectionString()
        Dim updateSqlBuilder As New StringBuilder()

        ' Build the SQL query that marks the row as deleted
        updateSqlBuilder.Append("UPDATE ")
        updateSqlBuilder.Append(tableName)
        updateSqlBuilder.Append(" SET bitEliminado = 1")
        updateSqlBuilder.Append(" WHERE ")
        updateSqlBuilder.Append(idColumnName)
        updateSqlBuilder.Append(" = @Id")

        Dim rawQuery As String = updateSqlBuilder.ToString()

        ' Create a SqlConnection and SqlCommand
        Using connection As New SqlConnection(connectionString)
            Using command As New SqlCommand(rawQuery, connection)
                ' Add parameter for the ID value
                command.Parameters.AddWithValue("@Id", idValue)

                connection.Open()
                command.ExecuteNonQuery()

            End Using
        End Using
    End Sub

    ''' <summary>
    ''' COUNT(*) returns an int, which CInt unboxes. Whether the comparison ignores case depends on
    ''' the column's collation. Returning inside the Using blocks still disposes the command and
    ''' connection.
    ''' </summary>
    Public Shared Function IsUsernameExists(username As String) As Boolean
        Dim connectionString As String = ConnectionHelper.GetConnectionString()

        Dim sql As String = "SELECT COUNT(*) FROM tbl_Funcionarios WHERE stringUserName = @Username"

        Using connection As New SqlConnection(connectionString)
            connection.Open()

            Using command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@Username", username)
                Dim count As Integer = CInt(command.ExecuteScalar())
                Return count > 0
            End Using
        End Using
    End Function

End Class
