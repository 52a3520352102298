' Builds fixed-length barcode text for items. CompleteBarCodeStringLen left-pads a code to a
' target length, and Build_C1C2_Embedded_BarCode pads the item code and the C1 and C2 codes to
' lengths read from SoftexSetupKeys. It then joins them behind a configured prefix, in an order
' chosen by another setup key.
Partial Public Class items_DAO

    Public Class BarCode

        ''' <summary>
        ''' Pads on the left with FixedCharToCompleteWith until the trimmed length reaches the
        ''' target, for example ("123", "6") gives "000123". The target arrives as a string and is
        ''' read with CDbl.
        ''' </summary>
        Public Shared Function CompleteBarCodeStringLen(ByVal BarCode_ As String, ByVal TargetLenght_ As String, Optional ByVal FixedCharToCompleteWith As String = "0") As String

            ' A target of 0 means no fixed length, so the code is only trimmed.
            If CDbl(TargetLenght_) = 0 Then
                Return BarCode_.Trim
            End If

            ' A code that is already as long as the target or longer is returned trimmed and never
            ' cut, so ("12345", "4") gives "12345".
            If BarCode_.Trim.Length >= CDbl(TargetLenght_) Then
                Return BarCode_.Trim
            End If

            Dim BC As String = BarCode_


            ' The count uses the trimmed length, but the padding goes onto the string as passed,
            ' so any spaces in it stay in the result.
            For I As Integer = 1 To CDbl(TargetLenght_) - BarCode_.Trim.Length
                BC = FixedCharToCompleteWith & BC
            Next


            Return BC


        End Function

        ''' <summary>
        ''' The item code, C1 code and C2 code are each padded to their own configured length and
        ''' then joined behind the identification digits.
        ''' </summary>
        Public Shared Function Build_C1C2_Embedded_BarCode(ByVal ItemBarCode_ As String, ByVal C1Code_ As String, ByVal C2Code_ As String) As String

            ' Each setup value goes through Val and CInt, so a value that Val reads as 0 leaves
            ' that part trimmed but not padded.
            Dim itemCodeFixedLenght As String = CompleteBarCodeStringLen(ItemBarCode_.Trim, CInt(Val(SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_MainItemCode_FixedLenght))), "0")

            Dim C1Code_FixedLenght As String = CompleteBarCodeStringLen(C1Code_.Trim, CInt(Val(SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_Fields_BarCode_FixedLenght))), "0")

            Dim C2Code_FixedLenght As String = CompleteBarCodeStringLen(C2Code_.Trim, CInt(Val(SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C2_Fields_BarCode_FixedLenght))), "0")

            Dim BarCodeStartDigits As String = SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_Identification_Digits)

            Dim FinalBarCode As String

            ' The key only has to exist for the item code to come first. With a prefix "2", item
            ' "00045", C1 "007" and C2 "12", this gives "20004500712", and the other order gives
            ' "20071200045".
            If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.BarCode_C1_C2_EmbeddingMode_ShowMainItemCodeFirst) = True Then
                FinalBarCode = BarCodeStartDigits.Trim & itemCodeFixedLenght.Trim & C1Code_FixedLenght.Trim & C2Code_FixedLenght.Trim
            Else
                FinalBarCode = BarCodeStartDigits.Trim & C1Code_FixedLenght.Trim & C2Code_FixedLenght.Trim & itemCodeFixedLenght.Trim

            End If

            Return FinalBarCode

            ' Enum  EnumSoftexKeyValue  BarCode_C1_C2_EmbeddingMode_Identification_Digits
            ' Enum  EnumSoftexKeyValue  BarCode_C1_C2_EmbeddingMode_MainItemCode_FixedLenght
            ' Enum  EnumSoftexKeyValue  BarCode_C1_Fields_BarCode_FixedLenght
            ' Enum  EnumSoftexKeyValue  BarCode_C2_Fields_BarCode_FixedLenght
            ' Enum  EnumSoftexKeyValue  BarCode_C1_C2_EmbeddingMode_ShowMainItemCodeFirst

        End Function


    End Class
End Class
