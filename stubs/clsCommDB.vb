' Stand-in for the maker's common database library, which can't be had: messages from the
' database's message table and the CSV/PDF file choice and writing, the members SK5011 calls.
Namespace CommDB
    Public Class clsCommDB
        Public mstrMsg_1 As String
        Public gintSYS_TYPE As Integer
        Public gstrUSER_ID As String

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        ''' <summary>0 ready, 1 cannot be opened, 2 file in use, 9 cancelled.</summary>
        Public mintCSV_Write_Status As Integer

        Private ReadOnly mstrConnect As String

        Public Sub New(ByVal strConnect As String)
            mstrConnect = strConnect
        End Sub

        ''' <summary>
        ''' Reads the first message numbered from intFrom to intTo into mstrMsg_1. False when there is none.
        ''' </summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Using con As New Npgsql.NpgsqlConnection(mstrConnect)
                con.Open()
                Using cmd As New Npgsql.NpgsqlCommand("SELECT MSG FROM M_MSG WHERE MSG_NO BETWEEN @F AND @T ORDER BY MSG_NO LIMIT 1", con)
                    cmd.Parameters.AddWithValue("F", intFrom)
                    cmd.Parameters.AddWithValue("T", intTo)
                    Dim objMsg As Object = cmd.ExecuteScalar()
                    If objMsg Is Nothing Then Return False
                    mstrMsg_1 = objMsg
                    Return True
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Asks for the file to write and sets mstrCSV_Write_File_Name and mintCSV_Write_Status.
        ''' </summary>
        Public Sub pfcCSV_Write_Main()
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = Path.GetFullPath(mstrCSV_Write_Path)
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 9
                    Return
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using
            If Not Path.GetExtension(mstrCSV_Write_File_Name).Equals(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk
            End If
            mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
            Try
                Using New FileStream(mstrCSV_Write_File_Name, FileMode.OpenOrCreate, FileAccess.Write, FileShare.None)
                End Using
                mintCSV_Write_Status = 0
            Catch ex As IOException When Not TypeOf ex Is DirectoryNotFoundException
                mintCSV_Write_Status = 2
            Catch
                mintCSV_Write_Status = 1
            End Try
        End Sub

        ''' <summary>
        ''' Writes strText as one line of the chosen file in Shift_JIS: blnAppend False starts the file.
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Text.Encoding.GetEncoding("shift_jis"))
                    sw.WriteLine(strText)
                End Using
                Return True
            Catch
                Return False
            End Try
        End Function
    End Class
End Namespace
