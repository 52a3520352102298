' Holds one Items row as an itemInfo object with one public field per column, and builds a
' multi-line text card for showing one item. The card is built by the shared toString_Details
' property from the fields of one itemInfo. It looks up the status name through MC_Translation,
' and the supplier, main group and subgroup names from tables that OfflineStorageModule returns.
' String fields start as "" and numeric fields start at zero, so any column a loader skips still
' formats without a null check.
Partial Public Class items_DAO
    ''' <summary>
    ''' One field for each EnumColumns member except NoColumnName, filled by LoadItem and
    ''' GetListDataObj, or set in bulk by GetObject.
    ''' </summary>
    Public Class itemInfo
        ''' <summary>
        ''' Strings start as "" rather than Nothing, so a DBNull column leaves "" behind and
        ''' toString_Details can call Partno.Trim safely.
        ''' </summary>
        Public Name As String = ""
        ''' <summary>
        ''' Stays 0 when no row was found, and the cached-item checks in the column properties
        ''' compare against it.
        ''' </summary>
        Public Serial As Int32
        Public Code As String = ""
        Public Supplier As Int32
        Public Maingroup As Int32
        Public Subgroup As Int32
        Public Remarks As String = ""
        Public Buyprice As Decimal
        Public Sellprice As Decimal
        Public Minstock As Decimal

        Public Maxstock As Decimal
        Public Status As Int32
        Public Salestaxes As Decimal
        Public Packsize As Int32
        Public Orderqty As Decimal
        ''' <summary>
        ''' When the column is DBNull this keeps DateTime.MinValue, the default for the type.
        ''' </summary>
        Public Lastupdate As DateTime
        Public Partno As String = ""
        Public Weight As Decimal
        Public Volume As Decimal
        Public Branch As Int32
        Public Treegroup As Int32
        Public Group3 As Int32
        Public Isproduct As Int32
        Public Israw As Int32
        Public Showonline As Int32
        Public Sellprice2 As Decimal
        Public Sellprice3 As Decimal
        Public Sellprice4 As Decimal
        Public Minsellprice As Decimal
        Public Internetprice As Decimal
        Public Group4 As Int32
        Public Hasbatchno As Int32
        Public Ename As String = ""
        Public Itemtype As Int32
        Public Costcoin As Int32
        Public Exwork As Decimal
        Public DiffCacheTime As Int32
        Public Unit As String = ""

    End Class

    ''' <summary>
    ''' Takes any itemInfo, not only the cached one, and reads only its fields plus the lookups.
    ''' </summary>
    Public Shared ReadOnly Property toString_Details(ByVal _obj As items_DAO.itemInfo) As String
        Get
            Dim sb As New System.Text.StringBuilder

            With sb
                .Append(Environment.NewLine)
                ' Each label goes on its own line with AppendLine, and its value follows on the
                ' next line.
                .AppendLine("كود الصنف: ").AppendLine(_obj.Code)
                .AppendLine("إسم الصنف: ").AppendLine(_obj.Name)
                .AppendLine("رقم القطعة: ")
                ' The part-number label is always written, but its value line only when the
                ' trimmed part number has text.
                If _obj.Partno.Trim.Length > 0 Then
                    .AppendLine(_obj.Partno)
                End If
                ' The status number is turned into a display name by MC_Translation.GetStatusName.
                .AppendLine("حالة الصنف: ").AppendLine(MC_Translation.GetStatusName(_obj.Status))

                ' The "0.00" format rounds to two decimals in the current culture, so a buy price
                ' of 12.5 shows as 12.50.
                .AppendLine("سعر الشراء: ").AppendLine(_obj.Buyprice.ToString("0.00"))
                .AppendLine("سعر بيع 1: ").AppendLine(_obj.Sellprice.ToString("0.00"))
                .AppendLine("سعر بيع 2: ").AppendLine(_obj.Sellprice2.ToString("0.00"))
                .AppendLine("سعر بيع 3: ").AppendLine(_obj.Sellprice3.ToString("0.00"))
                ' Sell price 4 is followed by an extra newline that separates the price block from
                ' the tax line.
                .AppendLine("سعر بيع 4: ").AppendLine(_obj.Sellprice4.ToString("0.00")).Append(Environment.NewLine)
                ' The "%" lands at the start of the line after the tax value, because AppendLine
                ' has already ended the value line.
                .AppendLine("ضريبة المبيعات : ").AppendLine(_obj.Salestaxes.ToString("0.00")).Append("%").Append(Environment.NewLine)
                ' Remarks are appended without their own newline, then AppendLine(NewLine) and
                ' Append(NewLine) leave a gap of blank lines after them.
                .AppendLine("وصف الصنف/ملاحظات: ").Append(_obj.Remarks).AppendLine(Environment.NewLine).Append(Environment.NewLine)

                .AppendLine("إسم المورد: ")
                ' A supplier serial of 0 writes only the label. Any other serial passes to
                ' GetDataBySerial with the suppliers table and the "name" column.
                If _obj.Supplier <> 0 Then
                    .AppendLine(SoftexEngine.Data_Handling_Modules.GetDataBySerial(_obj.Supplier, OfflineStorageModule.GetsuppliersTbl, "name"))
                End If

                .AppendLine("إسم المجموعة الرئيسية: ")
                If _obj.Maingroup <> 0 Then
                    .AppendLine(SoftexEngine.Data_Handling_Modules.GetDataBySerial(_obj.Maingroup, OfflineStorageModule.GetMainGroupsTbl, "name"))
                End If


                .AppendLine("إسم المجموعة الفرعية: ")

                If _obj.Subgroup <> 0 Then
                    ' Only a non-zero subgroup adds the trailing blank line before the unit line.
                    .AppendLine(SoftexEngine.Data_Handling_Modules.GetDataBySerial(_obj.Subgroup, OfflineStorageModule.GetSubGroupsTbl, "name")).Append(Environment.NewLine)
                End If


                ' Gives the unit and pack size on one line, for example "Box × 12" when Unit is
                ' "Box" and Packsize is 12.
                .AppendLine("الوحدة الرئيسية: ").Append(_obj.Unit).Append(" × ").Append(_obj.Packsize).Append(Environment.NewLine)
                ' Weight and volume use three decimals, so a weight of 1.2 shows as 1.200. No
                ' newline is written after the last value.
                .Append("وزن الوحدة: ").Append(_obj.Weight.ToString("0.000")).Append(" - سعة / مساحة الوحدة: ").Append(_obj.Volume.ToString("0.000"))

            End With

            Return sb.ToString

        End Get
    End Property
End Class
