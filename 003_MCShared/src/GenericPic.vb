' Stores, reads and deletes binary pictures in the genericpics table, each row keyed by a serial
' and tagged with a picture type and a side code. Every method opens its own connection inside a
' Using block, so an instance holds only the connection string and its methods can be called in
' any order. AddNew can replace earlier pictures for the same type and side code in one
' transaction. The readers fill an ObjGenericPic. Errors go to LogError and are reported through
' return values rather than thrown.
Imports SoftexEngine.Softex_Library_Variables_and_Routines

Public Class GenericPic

    Implements IDisposable

#Region "Members"

    Dim ConStr As String = ""

#End Region

#Region "Methods"

    Public Sub New()

        ConStr = StartupRoutines.DB.ExposeDbCnString(1234)

    End Sub

    ''' <summary>
    ''' Returns True only after the commit. Any exception, including a Nothing Pic failing at
    ''' Pic.Length, rolls back the transaction if it was begun and returns False.
    ''' </summary>
    Public Function AddNew(ByVal Pic() As Byte, ByVal Pictype As SystemEnums.EnumGenericPicType, ByVal SideCode As Integer, Optional ByVal DeleteOldRecord As Boolean = False) As Boolean

        Using cnn1 As New SqlClient.SqlConnection(ConStr)

            Dim MyTrans As SqlClient.SqlTransaction = Nothing

            Try

                cnn1.Open()

                MyTrans = cnn1.BeginTransaction

                ' The delete and the insert share MyTrans, so with DeleteOldRecord set, a failed
                ' insert leaves the earlier pictures in place. Without it, another row is added
                ' beside any existing rows for the same type and side code.
                If DeleteOldRecord Then

                    Using cmd As New SqlClient.SqlCommand("delete from genericpics where sidecode=@sidecode and pictype=@pictype", cnn1, MyTrans)

                        With cmd.Parameters
                            .AddWithValue("@pictype", Pictype)
                            .AddWithValue("@sidecode", SideCode)
                        End With

                        cmd.ExecuteNonQuery()

                    End Using

                End If

                Using cmd1 As New SqlClient.SqlCommand("insert into genericpics (pic,pictype,sidecode) values (@pic,@pictype,@sidecode)", cnn1, MyTrans)

                    With cmd1.Parameters
                        .AddWithValue("@pictype", Pictype)
                        .AddWithValue("@sidecode", SideCode)
                        ' The image parameter is built explicitly, with its size set to the array
                        ' length.
                        .Add(New SqlClient.SqlParameter("@pic", SqlDbType.Image, Pic.Length, ParameterDirection.Input, False, Nothing, Nothing, Nothing, DataRowVersion.Current, Pic))
                        cmd1.ExecuteNonQuery()
                    End With

                End Using

                MyTrans.Commit()

                cnn1.Close()

                Return True

            Catch ex As Exception
                If Not IsNothing(MyTrans) Then MyTrans.Rollback()
                LogError(ex.ToString)
                Return False
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Has three outcomes: an object with HasData True holding the row, an object with HasData
    ''' False when no row has this serial, or Nothing after LogError and Connerror are called.
    ''' Callers must check for Nothing before reading HasData.
    ''' </summary>
    Public Function GetGenericPic(ByVal Serial As Integer) As ObjGenericPic
        Dim GenericPicObj As New ObjGenericPic
        Using CMM As New SqlClient.SqlConnection(ConStr)

            Using SQL_COMMAND As New SqlClient.SqlCommand("select pic,pictype,sidecode,servernow from GenericPics where serial=@serial", CMM)
                SQL_COMMAND.Parameters.AddWithValue("@serial", Serial)
                Try

                    CMM.Open()
                    Dim READER As SqlClient.SqlDataReader
                    READER = SQL_COMMAND.ExecuteReader
                    If READER.Read Then

                        GenericPicObj.serial = Serial
                        ' A NULL pic cannot be cast to Byte() and would throw, which lands in the
                        ' Catch and makes the method return Nothing.
                        GenericPicObj.pic = CType(READER("pic"), Byte())
                        GenericPicObj.pictype = READER("pictype")
                        GenericPicObj.sidecode = READER("sidecode")
                        GenericPicObj.servernow = READER("servernow")
                        GenericPicObj.HasData = True
                    Else
                        GenericPicObj.HasData = False
                    End If

                    READER.Close() : READER = Nothing : CMM.Close()

                Catch ex As Exception
                    LogError(ex.ToString)
                    GenericPicObj = Nothing
                    Connerror("")
                End Try

            End Using
        End Using

        Return GenericPicObj
    End Function

    Public Function GetGenericPic(ByVal PicType As SystemEnums.EnumGenericPicType, ByVal SideCode As Integer) As ObjGenericPic

        Dim GenericPicObj As New ObjGenericPic

        Using CMM As New SqlClient.SqlConnection(ConStr)

            ' Several rows can share a type and side code when AddNew runs without
            ' DeleteOldRecord. Top 1 with order by serial picks the row with the smallest serial.
            ' Results follow the same Nothing and HasData rules as the serial overload.
            Using SQL_COMMAND As New SqlClient.SqlCommand("select top 1 serial,pic,pictype,sidecode,servernow from GenericPics where sidecode=@sidecode and pictype=@pictype order by serial", CMM)

                With SQL_COMMAND.Parameters
                    .AddWithValue("@sidecode", SideCode)
                    .AddWithValue("@pictype", PicType)
                End With

                Try
                    CMM.Open()
                    Dim READER As SqlClient.SqlDataReader
                    READER = SQL_COMMAND.ExecuteReader
                    If READER.Read Then

                        GenericPicObj.serial = READER("serial")
                        GenericPicObj.pic = CType(READER("pic"), Byte())
                        GenericPicObj.pictype = READER("pictype")
                        GenericPicObj.sidecode = READER("sidecode")
                        GenericPicObj.servernow = READER("servernow")
                        GenericPicObj.HasData = True
                    Else
                        GenericPicObj.HasData = False
                    End If
                    READER.Close()
                    READER = Nothing
                    CMM.Close()
                Catch ex As Exception
                    LogError(ex.ToString)
                    GenericPicObj = Nothing
                    Connerror("")
                End Try

            End Using
        End Using

        Return GenericPicObj
    End Function

    ''' <summary>
    ''' Returns the servernow value of the smallest-serial row for the type and side code, converted
    ''' to String on assignment. It returns an empty string when no row matches or the query fails,
    ''' so those two cases look the same to callers.
    ''' </summary>
    Public Function GetGenericPicServerNow(ByVal PicType As SystemEnums.EnumGenericPicType, ByVal SideCode As Integer) As String

        Dim Result As String = ""

        Using cnn1 As New SqlClient.SqlConnection(Me.ConStr)
            Dim RDR As SqlClient.SqlDataReader
            Try
                Using cmd As New SqlClient.SqlCommand("select servernow from genericpics where pictype=@pictype and sidecode=@sidecode order by serial", cnn1)

                    With cmd.Parameters
                        .AddWithValue("@pictype", PicType)
                        .AddWithValue("@sidecode", SideCode)
                    End With

                    cnn1.Open()
                    RDR = cmd.ExecuteReader
                    ' Only the first row is read, and any later rows are dropped when the reader
                    ' closes.
                    If RDR.Read Then Result = RDR(0)
                    RDR.Close()
                    cnn1.Close()

                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Result = ""
            End Try
        End Using
        Return Result

    End Function

#End Region

#Region "Delete Methods"

    ''' <summary>
    ''' Returns True whenever the statement runs, even if no row had this serial. False means an
    ''' exception was caught.
    ''' </summary>
    Public Function Delete(ByVal serial As Integer) As Boolean

        Using CMM As New SqlClient.SqlConnection(ConStr)
            Using SQL_COMMAND As New SqlClient.SqlCommand("delete from genericpics where serial=@serial", CMM)
                SQL_COMMAND.Parameters.AddWithValue("@serial", serial)
                Try
                    CMM.Open()
                    SQL_COMMAND.ExecuteNonQuery()
                    CMM.Close()
                    Return True
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return False
                End Try
            End Using
        End Using


    End Function

    ''' <summary>
    ''' Removes every picture with this type and side code, the same rows AddNew clears with
    ''' DeleteOldRecord, but outside any transaction. The return value follows the serial overload.
    ''' </summary>
    Public Function Delete(ByVal PicType As SystemEnums.EnumGenericPicType, ByVal SideCode As Integer) As Boolean

        Using CMM As New SqlClient.SqlConnection(ConStr)
            Using SQL_COMMAND As New SqlClient.SqlCommand("delete from genericpics where sidecode=@sidecode and pictype=@pictype", CMM)
                With SQL_COMMAND.Parameters
                    .AddWithValue("@pictype", PicType)
                    .AddWithValue("@sidecode", SideCode)
                End With
                Try
                    CMM.Open()
                    SQL_COMMAND.ExecuteNonQuery()
                    CMM.Close()
                    Return True
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return False
                End Try
            End Using
        End Using

    End Function

#End Region

#Region "GenericPic Type Class"

    ''' <summary>
    ''' Result holder filled by GetGenericPic. HasData separates a found row from an empty result,
    ''' and pictype holds the stored integer rather than the enum.
    ''' </summary>
    Public Class ObjGenericPic
        Public serial As Integer
        Public pic() As Byte
        Public pictype As Integer
        Public sidecode As Integer
        Public servernow As DateTime
        Public HasData As Boolean
    End Class

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The class holds no connection or other resource, so disposing only sets the flag.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
