' Adds two read-only lookups to RentalContracts_DAO, each running one scalar query on its own
' connection and giving 0 when the query fails. One proposes the next numeric contract Code; the
' other returns the Document value linked to a contract.
Imports System.Data.SqlClient
Imports SoftexEngine

Partial Public Class RentalContracts_DAO

#Region " Get Next Manual Code , Readonly Property "

    Public ReadOnly Property GetNextManualCode() As Integer
        Get
            Dim NewCode As Integer
            Using Cn As New SqlConnection(ConStr)
                Try
                    ' Only codes made entirely of digits count, so codes 7, 12 and A3 give 13;
                    ' with no numeric codes the result is 1.
                    Using Cm As New SqlCommand("select isnull(MAX(CAST(code as integer)),0) from RentalContracts where ISNUMERIC(code)=1 and LTRIM(RTRIM(code)) not like '%[^0-9]%'", Cn)
                        Cn.Open()
                        NewCode = Cm.ExecuteScalar + 1
                        Cn.Close()
                    End Using
                Catch ex As Exception
                    LogError(ex, " :: @RentalContracts_DAO_Partial.GetNextManualCode , Readonly Property")
                    NewCode = 0
                End Try
            End Using
            Return NewCode
        End Get
    End Property

    Public ReadOnly Property GetLinkedSalesDocSerial(_RentalContractID As Integer) As Integer
        Get
            Dim _DocumentID As Integer
            Using Cn As New SqlConnection(ConStr)
                Try
                    Using Cm As New SqlCommand("select isnull(document,0) from RentalContracts where serial=@serial and document in (select serial from documents)", Cn)
                        With Cm.Parameters
                            .AddWithValue("@serial", _RentalContractID)
                        End With
                        Cn.Open()
                        ' No matching row returns Nothing, which becomes 0 here, so a Document
                        ' absent from documents also gives 0.
                        _DocumentID = Cm.ExecuteScalar
                        Cn.Close()
                    End Using
                Catch ex As Exception
                    LogError(ex, " :: @RentalContracts_DAO_Partial.GetLinkedSalesDocSerial , Readonly Property")
                    Connerror("")
                    _DocumentID = 0
                End Try
            End Using
            Return _DocumentID
        End Get
    End Property

#End Region


End Class
