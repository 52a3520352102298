Imports MC_Shared
Imports Xunit

''' <summary>
''' One test per table DAO of 003, through its own code against the SQL Server stand-in: SaveData adds
''' (the new key back), LoadItem reads the row, GetDataTable lists it and pages it, SaveData
''' updates it, DeleteItem removes it.
''' </summary>
Public Class DaoTableTests

    ''' <summary>
    ''' Each test in this class follows the same path. It adds a row with serial 0, reads it back,
    ''' lists and pages it, updates it under its serial, and finally deletes it. The field checked
    ''' after the update is one whose value changed.
    ''' </summary>
    <Fact>
    Public Sub Bankmoves_DAO_adds_loads_lists_pages_updates_deletes()
        ' K comes from NewKey and T is its text. Every text value is suffixed with T so that this
        ' run's rows differ from rows left by other tests.
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Bankmoves_DAO(ConStr, DBName)
            ' Serial 0 makes SaveData insert a row. Added takes that result and gives back the new
            ' serial S, the key used by every later call.
            Dim S As Integer = Added(D.SaveData(0, K, "Movetext" & T, K, 2.5D, 2.5D, K, K, K, K, K, K, "Sidename" & T, "Movename" & T, K, K, K, 2.5D, K))
            ' Reading Movetext back shows that the text reached the row stored under S.
            Assert.Equal("Movetext" & T, D.LoadItem(S).Movetext)
            ListsAndPages(D, S)
            ' Filtered by its cheque (the column named Check).
            Assert.Equal(1, Listed(D, "Check", K).Tables("d0").Rows.Count)
            ' Passing S instead of 0 updates the same row. Only Movetext differs from the insert,
            ' gaining a 2 before the key text.
            Saved(D.SaveData(S, K, "Movetext2" & T, K, 2.5D, 2.5D, K, K, K, K, K, K, "Sidename" & T, "Movename" & T, K, K, K, 2.5D, K))
            Assert.Equal("Movetext2" & T, D.LoadItem(S).Movetext)
            ' Deletes runs last, after every read of S, and still inside the Using block that owns
            ' the DAO.
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Banks_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Banks_DAO(ConStr, DBName)
            ' The bank's name, account, phone, fax, swift and contact texts all carry T; the three
            ' trailing integers are K.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, "Remarks" & T, "Accno" & T, "Phone" & T, "Fax" & T, "Swiftdata" & T, "Person" & T, K, K, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            ' Name gains a 2 and every other argument is sent unchanged, so the load below can
            ' only see the new name through the update.
            Saved(D.SaveData(S, "Name2" & T, "Remarks" & T, "Accno" & T, "Phone" & T, "Fax" & T, "Swiftdata" & T, "Person" & T, K, K, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Checks_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Checks_DAO(ConStr, DBName)
            ' The decimals are 2.5 and the integers are K. Person is the text checked, both after
            ' the insert and after the update.
            Dim S As Integer = Added(D.SaveData(0, K, 2.5D, "Person" & T, "Bankname" & T, K, K, K, "Remarks" & T, "Manualno" & T, K, K, "Closetext" & T, K, K, 2.5D))
            Assert.Equal("Person" & T, D.LoadItem(S).Person)
            ListsAndPages(D, S)
            ' Person2 is the only argument that differs from the insert.
            Saved(D.SaveData(S, K, 2.5D, "Person2" & T, "Bankname" & T, K, K, K, "Remarks" & T, "Manualno" & T, K, K, "Closetext" & T, K, K, 2.5D))
            Assert.Equal("Person2" & T, D.LoadItem(S).Person)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Clients_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Clients_DAO(ConStr, DBName)
            ' The two decimals are 2.5 and each integer is K. Name is the first argument after the
            ' serial and is the value checked.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, "Phone" & T, "Fax" & T, "Mobile" & T, "Address" & T, "Person" & T, 2.5D, K, K, K, K, K, "Taxesno" & T, "Commercialno" & T, "Email" & T, K, K, K, K, K, K, K, "ManualCode" & T, 2.5D, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            ' Name2 replaces Name; phone, fax, mobile, address and the other columns are resent as
            ' before.
            Saved(D.SaveData(S, "Name2" & T, "Phone" & T, "Fax" & T, "Mobile" & T, "Address" & T, "Person" & T, 2.5D, K, K, K, K, K, "Taxesno" & T, "Commercialno" & T, "Email" & T, K, K, K, K, K, K, K, "ManualCode" & T, 2.5D, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ClientsAssets_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ClientsAssets_DAO(ConStr, DBName)
            ' The client asset row takes its name as the second argument after the serial, after
            ' one integer.
            Dim S As Integer = Added(D.SaveData(0, K, "Name" & T, K, K, "Remarks" & T, "Description" & T, K, K, K, K, "Notifylist" & T))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            ' The name is the only change, so the LoadItem below reads the updated row and not the
            ' original.
            Saved(D.SaveData(S, K, "Name2" & T, K, K, "Remarks" & T, "Description" & T, K, K, K, K, "Notifylist" & T))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ClientsItemsLocks_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ClientsItemsLocks_DAO(ConStr, DBName)
            ' Remarks is the only text column in this call, so it is the value checked after each
            ' save.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, 2.5D, 2.5D, K, K, K, "Remarks" & T, K))
            Assert.Equal("Remarks" & T, D.LoadItem(S).Remarks)
            ListsAndPages(D, S)
            ' Remarks2 is the single change; the decimals stay at 2.5.
            Saved(D.SaveData(S, K, K, K, 2.5D, 2.5D, K, K, K, "Remarks2" & T, K))
            Assert.Equal("Remarks2" & T, D.LoadItem(S).Remarks)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ClientsProjects_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ClientsProjects_DAO(ConStr, DBName)
            ' The project's name is checked. The remarks and notify list keep the same text in the
            ' update.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, K, K, K, K, K, K, K, "Remarks" & T, "Notifylist" & T))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, K, K, K, K, K, K, K, "Remarks" & T, "Notifylist" & T))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ClientsRelatedCtypes_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ClientsRelatedCtypes_DAO(ConStr, DBName)
            ' This table has no text columns. The first integer, read back as Scode, is the
            ' checked value.
            Dim S As Integer = Added(D.SaveData(0, K, K, K))
            Assert.Equal(K, D.LoadItem(S).Scode)
            ListsAndPages(D, S)
            ' The update sends K + 1 in the Scode position, so an integer change is what shows
            ' that the update took effect.
            Saved(D.SaveData(S, K + 1, K, K))
            Assert.Equal(K + 1, D.LoadItem(S).Scode)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ClientsSubscriptions_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ClientsSubscriptions_DAO(ConStr, DBName)
            ' Movetext, the third argument after the serial, is checked. The two decimals are 2.5.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, "Movetext" & T, 2.5D, K, 2.5D, K, "Remarks" & T, K, K))
            Assert.Equal("Movetext" & T, D.LoadItem(S).Movetext)
            ListsAndPages(D, S)
            ' Movetext2 is the only change; Remarks keeps its text.
            Saved(D.SaveData(S, K, K, K, "Movetext2" & T, 2.5D, K, 2.5D, K, "Remarks" & T, K, K))
            Assert.Equal("Movetext2" & T, D.LoadItem(S).Movetext)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Cmoves_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Cmoves_DAO(ConStr, DBName)
            ' Now fills the one date argument, and its value is not asserted. Movetext is the
            ' field checked.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, K, "Movetext" & T, 2.5D, 2.5D, 2.5D, 2.5D, K, K, K, K, K, K, Now, K, K, 2.5D, K, K, K))
            Assert.Equal("Movetext" & T, D.LoadItem(S).Movetext)
            ListsAndPages(D, S)
            ' Apart from Now, which is evaluated again on this call, only Movetext differs from
            ' the insert.
            Saved(D.SaveData(S, K, K, K, K, "Movetext2" & T, 2.5D, 2.5D, 2.5D, 2.5D, K, K, K, K, K, K, Now, K, K, 2.5D, K, K, K))
            Assert.Equal("Movetext2" & T, D.LoadItem(S).Movetext)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Ctypes_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Ctypes_DAO(ConStr, DBName)
            ' The tree code text is resent unchanged in the update, and Name is the checked field.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, "Treecode" & T, K, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, "Treecode" & T, K, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub CustomFields_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New CustomFields_DAO(ConStr, DBName)
            ' The field name, the third argument after the serial, is what LoadItem gives back
            ' below.
            Dim S As Integer = Added(D.SaveData(0, K, K, "Fieldname" & T, "Fieldvalue" & T, K, K, K))
            Assert.Equal("Fieldname" & T, D.LoadItem(S).Fieldname)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, "Fieldname2" & T, "Fieldvalue" & T, K, K, K))
            Assert.Equal("Fieldname2" & T, D.LoadItem(S).Fieldname)
            ' Set one field before any load, then read another.
            Using Fresh As New CustomFields_DAO(ConStr, DBName)
                ' A new DAO instance sets Fieldvalue for S before anything is loaded. The read of
                ' Fieldname afterwards must still give the name stored by the update above.
                Fresh.Fieldvalue(S) = "Fieldvalue2" & T
                Assert.Equal("Fieldname2" & T, Fresh.Fieldname(S))
            End Using
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub CustomFieldsTemplates_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New CustomFieldsTemplates_DAO(ConStr, DBName)
            ' Description is checked here, not Name, because Name keeps the same text in the
            ' update.
            Dim S As Integer = Added(D.SaveData(0, K, "Description" & T, K, "Name" & T, K, K, K))
            Assert.Equal("Description" & T, D.LoadItem(S).Description)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, "Description2" & T, K, "Name" & T, K, K, K))
            Assert.Equal("Description2" & T, D.LoadItem(S).Description)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub DocClasses_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New DocClasses_DAO(ConStr, DBName)
            ' Doc classes take only a name and one integer.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Documents_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Documents_DAO(ConStr, DBName)
            ' Now fills the date argument, and the decimals are all 2.5. Remarks is the text
            ' checked, while Movetext, Visano and the customer name are carried unchanged.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, K, K, 2.5D, 2.5D, 2.5D, 2.5D, "Remarks" & T, K, "Movetext" & T, K, K, K, K, Now, K, 2.5D, 2.5D, K, K, 2.5D, K, K, K, 2.5D, K, K, "Visano" & T, "Visacustomername" & T, 2.5D, K, K, 2.5D))
            Assert.Equal("Remarks" & T, D.LoadItem(S).Remarks)
            ListsAndPages(D, S)
            ' Apart from Now, only Remarks differs from the insert.
            Saved(D.SaveData(S, K, K, K, K, K, 2.5D, 2.5D, 2.5D, 2.5D, "Remarks2" & T, K, "Movetext" & T, K, K, K, K, Now, K, 2.5D, 2.5D, K, K, 2.5D, K, K, K, 2.5D, K, K, "Visano" & T, "Visacustomername" & T, 2.5D, K, K, 2.5D))
            Assert.Equal("Remarks2" & T, D.LoadItem(S).Remarks)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub GeneralEvents_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New GeneralEvents_DAO(ConStr, DBName)
            ' The event's name follows three integers and is the field checked.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, "Name" & T, "Remarks" & T, K, K, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, K, "Name2" & T, "Remarks" & T, K, K, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Guards_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Guards_DAO(ConStr, DBName)
            ' Remarks is checked, while Sidename, Movename and Movetext keep their texts in the
            ' update.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, "Remarks" & T, K, K, K, "Sidename" & T, "Movename" & T, "Movetext" & T, K, K, K, K, 2.5D))
            Assert.Equal("Remarks" & T, D.LoadItem(S).Remarks)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, K, "Remarks2" & T, K, K, K, "Sidename" & T, "Movename" & T, "Movetext" & T, K, K, K, K, 2.5D))
            Assert.Equal("Remarks2" & T, D.LoadItem(S).Remarks)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ImConItems_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ImConItems_DAO(ConStr, DBName)
            ' Remarks is the only text column of this call.
            Dim S As Integer = Added(D.SaveData(0, K, 2.5D, 2.5D, K, 2.5D, 2.5D, "Remarks" & T, K, K, K))
            Assert.Equal("Remarks" & T, D.LoadItem(S).Remarks)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, 2.5D, 2.5D, K, 2.5D, 2.5D, "Remarks2" & T, K, K, K))
            Assert.Equal("Remarks2" & T, D.LoadItem(S).Remarks)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ImContainers_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ImContainers_DAO(ConStr, DBName)
            ' The container number, the first argument after the serial, is the checked text.
            Dim S As Integer = Added(D.SaveData(0, "Containerno" & T, K, K, "Packinglistno" & T, "Markings" & T, "Remarks" & T))
            Assert.Equal("Containerno" & T, D.LoadItem(S).Containerno)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Containerno2" & T, K, K, "Packinglistno" & T, "Markings" & T, "Remarks" & T))
            Assert.Equal("Containerno2" & T, D.LoadItem(S).Containerno)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ImContracts_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ImContracts_DAO(ConStr, DBName)
            ' Remarks is checked. Name and Code are resent unchanged.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, 2.5D, "Remarks" & T, "Name" & T, "Code" & T, K, K))
            Assert.Equal("Remarks" & T, D.LoadItem(S).Remarks)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, K, 2.5D, "Remarks2" & T, "Name" & T, "Code" & T, K, K))
            Assert.Equal("Remarks2" & T, D.LoadItem(S).Remarks)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub IMExpMoves_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New IMExpMoves_DAO(ConStr, DBName)
            ' Movetext is the one text argument.
            Dim S As Integer = Added(D.SaveData(0, K, K, "Movetext" & T, 2.5D, K, 2.5D, K, K, K, K, K, K, K, K, K))
            Assert.Equal("Movetext" & T, D.LoadItem(S).Movetext)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, "Movetext2" & T, 2.5D, K, 2.5D, K, K, K, K, K, K, K, K, K))
            Assert.Equal("Movetext2" & T, D.LoadItem(S).Movetext)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ImItems_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ImItems_DAO(ConStr, DBName)
            ' Remarks sits after three decimals and is the checked field.
            Dim S As Integer = Added(D.SaveData(0, K, 2.5D, 2.5D, 2.5D, "Remarks" & T, K, K, 2.5D, K))
            Assert.Equal("Remarks" & T, D.LoadItem(S).Remarks)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, 2.5D, 2.5D, 2.5D, "Remarks2" & T, K, K, 2.5D, K))
            Assert.Equal("Remarks2" & T, D.LoadItem(S).Remarks)
            ' An empty column list selects all columns, in the plain and in the paged form.
            Dim F As List(Of ImItems_DAO.Criteria) = CType(Equal(GetType(ImItems_DAO), "Serial", S), List(Of ImItems_DAO.Criteria))
            ' An empty column list returns all columns, so Remarks can be read without naming it.
            Assert.Equal("Remarks2" & T, D.GetDataTable(New List(Of ImItems_DAO.EnumColumns), F).Tables("d0").Rows(0)("Remarks"))
            ' The same filter through the paged form still gives the one row, first in d0.
            Assert.Equal("Remarks2" & T, D.GetDataTable(New List(Of ImItems_DAO.EnumColumns), F, New SoftexDAO.RangeInfo(True, 1, 1)).Tables("d0").Rows(0)("Remarks"))
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub IMLCs_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New IMLCs_DAO(ConStr, DBName)
            ' Name, the first argument after the serial, is checked. Every other text carries T.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, "Supplierinvoiceno" & T, "Supplierproformano" & T, "Remarks" & T, K, K, K, "Blno" & T, "Ffname" & T, "Sealinename" & T, "Loadingport" & T, "Arrivalport" & T, 2.5D, "Customsbroker" & T, K, "Customsdocno" & T, K, K, K, K, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, "Supplierinvoiceno" & T, "Supplierproformano" & T, "Remarks" & T, K, K, K, "Blno" & T, "Ffname" & T, "Sealinename" & T, "Loadingport" & T, "Arrivalport" & T, 2.5D, "Customsbroker" & T, K, "Customsdocno" & T, K, K, K, K, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ImRequiredDocs_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ImRequiredDocs_DAO(ConStr, DBName)
            ' Remarks is checked; Opremarks and DocName keep their texts in the update.
            Dim S As Integer = Added(D.SaveData(0, K, "Remarks" & T, K, K, K, K, K, "Opremarks" & T, "DocName" & T))
            Assert.Equal("Remarks" & T, D.LoadItem(S).Remarks)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, "Remarks2" & T, K, K, K, K, K, "Opremarks" & T, "DocName" & T))
            Assert.Equal("Remarks2" & T, D.LoadItem(S).Remarks)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Income_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Income_DAO(ConStr, DBName)
            ' Movetext follows two integers.
            Dim S As Integer = Added(D.SaveData(0, K, K, "Movetext" & T, K, K, K, 2.5D, K, 2.5D, K, K, K, K))
            Assert.Equal("Movetext" & T, D.LoadItem(S).Movetext)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, "Movetext2" & T, K, K, K, 2.5D, K, 2.5D, K, K, K, K))
            Assert.Equal("Movetext2" & T, D.LoadItem(S).Movetext)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ItemMoves_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ItemMoves_DAO(ConStr, DBName)
            ' Now fills the date argument. Movetext, Batchno and Remarks are the texts, and only
            ' Movetext is asserted.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, 2.5D, 2.5D, 2.5D, K, K, K, 2.5D, "Movetext" & T, 2.5D, "Batchno" & T, 2.5D, 2.5D, "Remarks" & T, 2.5D, 2.5D, K, 2.5D, K, K, 2.5D, Now, K, K, K, K, K))
            Assert.Equal("Movetext" & T, D.LoadItem(S).Movetext)
            ListsAndPages(D, S)
            ' Apart from Now, only Movetext differs from the insert.
            Saved(D.SaveData(S, K, K, K, 2.5D, 2.5D, 2.5D, K, K, K, 2.5D, "Movetext2" & T, 2.5D, "Batchno" & T, 2.5D, 2.5D, "Remarks" & T, 2.5D, 2.5D, K, 2.5D, K, K, 2.5D, Now, K, K, K, K, K))
            Assert.Equal("Movetext2" & T, D.LoadItem(S).Movetext)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ItemPrices_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ItemPrices_DAO(ConStr, DBName)
            ' Packname is the one text argument and is the value checked.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, K, 2.5D, 2.5D, 2.5D, "Packname" & T, 2.5D, K, K, K))
            Assert.Equal("Packname" & T, D.LoadItem(S).Packname)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, K, K, 2.5D, 2.5D, 2.5D, "Packname2" & T, 2.5D, K, K, K))
            Assert.Equal("Packname2" & T, D.LoadItem(S).Packname)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Items_c1c2_Setup_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Items_c1c2_Setup_DAO(ConStr, DBName)
            ' This row has no text columns. BuyPriceModifier, the first decimal, is the value read
            ' back.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, 2.5D, 2.5D, 2.5D, 2.5D, 2.5D, K, K))
            Assert.Equal(2.5D, D.LoadItem(S).BuyPriceModifier)
            ListsAndPages(D, S)
            ' The first decimal goes from 2.5 to 7.5, and the other four decimals stay at 2.5.
            Saved(D.SaveData(S, K, K, K, 7.5D, 2.5D, 2.5D, 2.5D, 2.5D, K, K))
            Assert.Equal(7.5D, D.LoadItem(S).BuyPriceModifier)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Items_PriceChangesLog_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Items_PriceChangesLog_DAO(ConStr, DBName)
            ' The first decimal is read back as Originalfieldvalue.
            Dim S As Integer = Added(D.SaveData(0, K, K, 2.5D, 2.5D, K))
            Assert.Equal(2.5D, D.LoadItem(S).Originalfieldvalue)
            ListsAndPages(D, S)
            ' Only that decimal changes, from 2.5 to 7.5.
            Saved(D.SaveData(S, K, K, 7.5D, 2.5D, K))
            Assert.Equal(7.5D, D.LoadItem(S).Originalfieldvalue)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ItemsAddOns_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ItemsAddOns_DAO(ConStr, DBName)
            ' Name, the only text column, is checked.
            Dim S As Integer = Added(D.SaveData(0, K, K, "Name" & T))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, "Name2" & T))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub LCExpDetails_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New LCExpDetails_DAO(ConStr, DBName)
            ' The first decimal is read back as Amount.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, 2.5D, 2.5D, K, 2.5D, 2.5D, K, 2.5D, K))
            Assert.Equal(2.5D, D.LoadItem(S).Amount)
            ListsAndPages(D, S)
            ' Amount goes from 2.5 to 7.5 while the other decimals stay at 2.5.
            Saved(D.SaveData(S, K, K, K, 7.5D, 2.5D, K, 2.5D, 2.5D, K, 2.5D, K))
            Assert.Equal(7.5D, D.LoadItem(S).Amount)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub LoanMoves_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New LoanMoves_DAO(ConStr, DBName)
            ' Movetext is the one text argument.
            Dim S As Integer = Added(D.SaveData(0, K, "Movetext" & T, K, 2.5D, 2.5D, K, K, K))
            Assert.Equal("Movetext" & T, D.LoadItem(S).Movetext)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, "Movetext2" & T, K, 2.5D, 2.5D, K, K, K))
            Assert.Equal("Movetext2" & T, D.LoadItem(S).Movetext)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Loans_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Loans_DAO(ConStr, DBName)
            ' The last integer argument is Scode, which the second update below changes.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, K, "Remarks" & T, K, K, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, K, "Remarks" & T, K, K, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            ' An update keeps a changed Scode too.
            Saved(D.SaveData(S, "Name2" & T, K, "Remarks" & T, K, K, K + 1))
            ' The second update differs from the first only in its last argument, so K + 1 can
            ' come only from that update.
            Assert.Equal(K + 1, D.LoadItem(S).Scode)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Maingroups_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Maingroups_DAO(ConStr, DBName)
            ' Name is followed by four integers.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, K, K, K, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, K, K, K, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub MCUsersLogs_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New MCUsersLogs_DAO(ConStr, DBName)
            ' Details is checked; Userremarks keeps its text.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, "Details" & T, K, K, "Userremarks" & T))
            Assert.Equal("Details" & T, D.LoadItem(S).Details)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, K, "Details2" & T, K, K, "Userremarks" & T))
            Assert.Equal("Details2" & T, D.LoadItem(S).Details)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Pics_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Pics_DAO(ConStr, DBName)
            ' Byte arrays fill the two binary arguments. Category, the integer after the first
            ' array, is the checked value.
            Dim S As Integer = Added(D.SaveData(0, New Byte() {1, 2, 3}, K, K, K, New Byte() {1, 2, 3}))
            Assert.Equal(K, D.LoadItem(S).Category)
            ListsAndPages(D, S)
            ' Category goes from K to K + 1, and both arrays are resent unchanged.
            Saved(D.SaveData(S, New Byte() {1, 2, 3}, K + 1, K, K, New Byte() {1, 2, 3}))
            Assert.Equal(K + 1, D.LoadItem(S).Category)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub POS_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New POS_DAO(ConStr, DBName)
            ' Name is checked; Passx and Setupfields keep their texts.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, K, K, "Passx" & T, K, K, K, K, K, "Setupfields" & T, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, K, K, "Passx" & T, K, K, K, K, K, "Setupfields" & T, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            ' Noise words are stripped at the start of the text too, and i is one of them.
            Assert.Equal("sell cars", D.StripNoiseWords("They sell i cars"))
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub POS_Outlets_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New POS_Outlets_DAO(ConStr, DBName)
            ' The first integer after the serial is read back as Pos.
            Dim S As Integer = Added(D.SaveData(0, K, K, K))
            Assert.Equal(K, D.LoadItem(S).Pos)
            ListsAndPages(D, S)
            ' Pos goes to K + 1 and the other two integers stay K.
            Saved(D.SaveData(S, K + 1, K, K))
            Assert.Equal(K + 1, D.LoadItem(S).Pos)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub RentalContracts_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New RentalContracts_DAO(ConStr, DBName)
            ' Code, the first argument after the serial, is checked, along with one integer after
            ' the update.
            Dim S As Integer = Added(D.SaveData(0, "Code" & T, K, K, K, K, K, K, K, K, K, K, "Remarks" & T, "Startlocation" & T, "Endlocation" & T, K, K, K, K, K, K, K, 2.5D, K))
            Assert.Equal("Code" & T, D.LoadItem(S).Code)
            ListsAndPages(D, S)
            ' Two values change here: the code text, and the tenth integer after it, which is set
            ' to K + 1.
            Saved(D.SaveData(S, "Code2" & T, K, K, K, K, K, K, K, K, K + 1, K, "Remarks" & T, "Startlocation" & T, "Endlocation" & T, K, K, K, K, K, K, K, 2.5D, K))
            Assert.Equal("Code2" & T, D.LoadItem(S).Code)
            ' The K + 1 sent above comes back as Sidecode.
            Assert.Equal(K + 1, D.LoadItem(S).Sidecode)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Res_TableMoves_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Res_TableMoves_DAO(ConStr, DBName)
            ' Remarks is checked; Groupkey keeps its text.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, 2.5D, 2.5D, K, K, "Remarks" & T, K, "Groupkey" & T))
            Assert.Equal("Remarks" & T, D.LoadItem(S).Remarks)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, K, 2.5D, 2.5D, K, K, "Remarks2" & T, K, "Groupkey" & T))
            Assert.Equal("Remarks2" & T, D.LoadItem(S).Remarks)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Res_Tables_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Res_Tables_DAO(ConStr, DBName)
            ' Name is checked; Remarks is resent unchanged.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, K, K, K, K, K, "Remarks" & T, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, K, K, K, K, K, "Remarks" & T, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub ResKitchenDisplayUnits_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New ResKitchenDisplayUnits_DAO(ConStr, DBName)
            ' Name is checked; Pincode keeps its text.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, K, K, "Pincode" & T, K, K, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, K, K, "Pincode" & T, K, K, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub RouteClients_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New RouteClients_DAO(ConStr, DBName)
            ' Remarks, after two integers, is the one text checked.
            Dim S As Integer = Added(D.SaveData(0, K, K, "Remarks" & T, K))
            Assert.Equal("Remarks" & T, D.LoadItem(S).Remarks)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, "Remarks2" & T, K))
            Assert.Equal("Remarks2" & T, D.LoadItem(S).Remarks)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub RouteMoves_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New RouteMoves_DAO(ConStr, DBName)
            ' Routeremarks is checked; Opremarks keeps its text.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, K, K, K, K, K, "Routeremarks" & T, "Opremarks" & T, K))
            Assert.Equal("Routeremarks" & T, D.LoadItem(S).Routeremarks)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, K, K, K, K, K, K, "Routeremarks2" & T, "Opremarks" & T, K))
            Assert.Equal("Routeremarks2" & T, D.LoadItem(S).Routeremarks)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Routes_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Routes_DAO(ConStr, DBName)
            ' Name is checked; Remarks is resent unchanged.
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, K, K, "Remarks" & T, K, K))
            Assert.Equal("Name" & T, D.LoadItem(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, K, K, "Remarks" & T, K, K))
            Assert.Equal("Name2" & T, D.LoadItem(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Safes_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Safes_DAO(ConStr, DBName)
            Dim S As Integer = Added(D.SaveData(0, "Name" & T, "Remarks" & T, K, K, K, K, K, K))
            ' Safes_DAO is read back through GetObj, not LoadItem.
            Assert.Equal("Name" & T, D.GetObj(S).Name)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, "Name2" & T, "Remarks" & T, K, K, K, K, K, K))
            Assert.Equal("Name2" & T, D.GetObj(S).Name)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Schedules_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Schedules_DAO(ConStr, DBName)
            ' Movedate is passed and read back as text, so it is the checked value.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, "Movedate" & T, K, "Movetext" & T, K, K, K, K, K, K, K, "OperationRemarks" & T))
            Assert.Equal("Movedate" & T, D.GetObj(S).Movedate)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, K, K, "Movedate2" & T, K, "Movetext" & T, K, K, K, K, K, K, K, "OperationRemarks" & T))
            ' The changed Movedate text shows that the update reached the row.
            Assert.Equal("Movedate2" & T, D.GetObj(S).Movedate)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub SoftUsersAddOns_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New SoftUsersAddOns_DAO(ConStr, DBName)
            ' Keyname is checked; Keyvalue is resent unchanged.
            Dim S As Integer = Added(D.SaveData(0, K, "Keyname" & T, "Keyvalue" & T))
            Assert.Equal("Keyname" & T, D.LoadItem(S).Keyname)
            ListsAndPages(D, S)
            Saved(D.SaveData(S, K, "Keyname2" & T, "Keyvalue" & T))
            Assert.Equal("Keyname2" & T, D.LoadItem(S).Keyname)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub StoresCustomItemLimits_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New StoresCustomItemLimits_DAO(ConStr, DBName)
            ' The first decimal is read back as Minqty.
            Dim S As Integer = Added(D.SaveData(0, K, K, 2.5D, 2.5D, 2.5D, K))
            Assert.Equal(2.5D, D.LoadItem(S).Minqty)
            ListsAndPages(D, S)
            ' Minqty goes from 2.5 to 7.5 while the other decimals stay at 2.5.
            Saved(D.SaveData(S, K, K, 7.5D, 2.5D, 2.5D, K))
            Assert.Equal(7.5D, D.LoadItem(S).Minqty)
            Deletes(D, S)
        End Using
    End Sub

    <Fact>
    Public Sub Suppmoves_DAO_adds_loads_lists_pages_updates_deletes()
        Dim K As Integer = NewKey(), T As String = K.ToString
        Using D As New Suppmoves_DAO(ConStr, DBName)
            ' Movetext is the one text argument, among four decimals of 2.5 and many integers of
            ' K.
            Dim S As Integer = Added(D.SaveData(0, K, K, K, K, "Movetext" & T, 2.5D, 2.5D, 2.5D, 2.5D, K, K, K, K, K, K, K, K, 2.5D, K, K, K))
            Assert.Equal("Movetext" & T, D.LoadItem(S).Movetext)
            ListsAndPages(D, S)
            ' Movetext2 is the only change from the insert.
            Saved(D.SaveData(S, K, K, K, K, "Movetext2" & T, 2.5D, 2.5D, 2.5D, 2.5D, K, K, K, K, K, K, K, K, 2.5D, K, K, K))
            Assert.Equal("Movetext2" & T, D.LoadItem(S).Movetext)
            ' The row is removed last, after its update has been read back.
            Deletes(D, S)
        End Using
    End Sub

End Class
