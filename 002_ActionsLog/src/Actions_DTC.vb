Imports ActionsLog.GlobalFunctions
Imports System.Data.SqlClient

''' <summary>
''' Names the actions of this back office and arranges them as a two-level tree in the shared
''' action-type table. Every other member forwards to MainClass or to GlobalFunctions.
''' </summary>
Public Class Actions_DTC : Inherits ActionsLog.MainClass

    ''' <summary>
    ''' All three arguments go to MainClass unchanged. This class keeps no state of its own.
    ''' </summary>
    Sub New(ByVal DB_ As SoftexEngine.SoftexSQLDB, ByVal Scode_ As Integer, ByVal UserName_ As String)
        ' VB requires MyBase.New to be the first statement of a derived constructor, so nothing in
        ' this class can run before MainClass has received DB_, Scode_ and UserName_. Any setup
        ' added to this constructor runs only after the base constructor has finished.
        MyBase.New(DB_, Scode_, UserName_)
    End Sub

    ''' <summary>
    ''' Each value is the code for one action type, and each entity group ends in an _All member.
    ''' BuildActionsTBl uses the _All member as the parent code of that group's rows. For example,
    ''' Airlines_All (4) is the parent of Airlines_Add (1), Airlines_Edit (2) and Airlines_Delete
    ''' (3). Every value is written out explicitly, so a member's place in this list does not set
    ''' its number. A new member needs a number no other member uses. VB lets two members share a
    ''' value, and then their rows in the table could not be told apart.
    ''' </summary>
    Enum EnumActions
        ''' <summary>
        ''' Root of the tree. Every group row added in BuildActionsTBl names 0 as its parent, and no
        ''' row for 0 itself is added in this class.
        ''' </summary>
        AllActions = 0
        ''' <summary>
        ''' Airlines takes codes 1–4: Add, Edit and Delete in that order, then the group value. Most
        ''' groups that follow repeat this four-code run, so a plain group starting at n ends at n +
        ''' 3. For example, Airports starts at 5 and ends at 8.
        ''' </summary>
        Airlines_Add = 1
        Airlines_Edit = 2
        Airlines_Delete = 3
        Airlines_All = 4
        ''' <summary>
        ''' The codes run one after another with no gap from 0 up to 334. A new member cannot be
        ''' slotted between two existing ones without renumbering every later member, and that would
        ''' change the code each of those members writes into the action-type table. The imported
        ''' actions were instead given 333 and 334 after the last member.
        ''' </summary>
        Airports_Add = 5
        Airports_Edit = 6
        Airports_Delete = 7
        Airports_All = 8
        Areas_Add = 9
        Areas_Edit = 10
        Areas_Delete = 11
        Areas_All = 12
        ''' <summary>
        ''' Cities (13–16) and Countries (17–20) follow the four-code pattern. Their _All values are
        ''' the ones BuildActionsTBl passes as the third argument for their child rows.
        ''' </summary>
        Cities_Add = 13
        Cities_Edit = 14
        Cities_Delete = 15
        Cities_All = 16
        Countries_Add = 17
        Countries_Edit = 18
        Countries_Delete = 19
        Countries_All = 20
        Currencies_Add = 21
        ''' <summary>
        ''' Users runs from 53 to 57. BuildActionsTBl adds its children in the order Add, Delete,
        ''' Edit and then ChangePassword, which is not the order of their codes.
        ''' </summary>
        Currencies_Edit = 22
        Currencies_Delete = 23
        Currencies_All = 24
        HotelTypes_Add = 25
        HotelTypes_Edit = 26
        HotelTypes_Delete = 27
        HotelTypes_All = 28
        Languages_Add = 29
        Languages_Edit = 30
        Languages_Delete = 31
        Languages_All = 32
        Markets_Add = 33
        Markets_Edit = 34
        Markets_Delete = 35
        Markets_All = 36
        MealPlans_Add = 37
        MealPlans_Edit = 38
        MealPlans_Delete = 39
        MealPlans_All = 40
        RatesSeasons_Add = 41
        RatesSeasons_Edit = 42
        RatesSeasons_Delete = 43
        RatesSeasons_All = 44
        RoomTypes_Add = 45
        RoomTypes_Edit = 46
        RoomTypes_Delete = 47
        RoomTypes_All = 48
        SupplierTypes_Add = 49
        SupplierTypes_Edit = 50
        SupplierTypes_Delete = 51
        SupplierTypes_All = 52
        Users_Add = 53
        Users_Edit = 54
        Users_Delete = 55
        ''' <summary>
        ''' Users has a fifth member, so its _All value is 57 rather than 56. Groups differ in size,
        ''' so there is no way to work out an _All value from its group's first member.
        ''' </summary>
        Users_ChangePassword = 56
        Users_All = 57
        ''' <summary>
        ''' After the five-member Users group, numbering resumes at 58. From here on, each _All
        ''' value is one higher than it would be if every earlier group had four members. For
        ''' example, VisaTypes_All is 61 instead of 60.
        ''' </summary>
        VisaTypes_Add = 58
        VisaTypes_Edit = 59
        VisaTypes_Delete = 60
        VisaTypes_All = 61
        ''' <summary>
        ''' The AddServiceTypes group covers 62–65. AddServiceTypes_Add is that group's own Add
        ''' action, and its display row reads "Add Additional Service Type".
        ''' </summary>
        AddServiceTypes_Add = 62
        AddServiceTypes_Edit = 63
        AddServiceTypes_Delete = 64
        AddServiceTypes_All = 65
        AirportServiceTypes_Add = 66
        AirportServiceTypes_Edit = 67
        AirportServiceTypes_Delete = 68
        AirportServiceTypes_All = 69
        ''' <summary>
        ''' ToursCategories (70–73) is numbered before ToursDefinitions (74–77). BuildActionsTBl
        ''' still adds the definition rows first, because row order in the table follows the code in
        ''' that method and not these values.
        ''' </summary>
        ToursCategories_Add = 70
        ToursCategories_Edit = 71
        ToursCategories_Delete = 72
        ToursCategories_All = 73
        ToursDefinitions_Add = 74
        ToursDefinitions_Edit = 75
        ToursDefinitions_Delete = 76
        ToursDefinitions_All = 77
        ''' <summary>
        ''' TransfersCategories (78–81) comes before Transfers (82–85). The Transfers_* rows are the
        ''' ones shown as "Transfer Definition".
        ''' </summary>
        TransfersCategories_Add = 78
        TransfersCategories_Edit = 79
        TransfersCategories_Delete = 80
        TransfersCategories_All = 81
        Transfers_Add = 82
        Transfers_Edit = 83
        Transfers_Delete = 84
        Transfers_All = 85
        VisaServices_Add = 86
        VisaServices_Edit = 87
        VisaServices_Delete = 88
        VisaServices_All = 89
        ''' <summary>
        ''' Hotels is numbered 90–93, yet its rows are the first this class adds, ahead of Airlines
        ''' at 1–4.
        ''' </summary>
        Hotels_Add = 90
        Hotels_Edit = 91
        Hotels_Delete = 92
        Hotels_All = 93
        Facilities_Hotel_Add = 94
        Facilities_Hotel_Edit = 95
        Facilities_Hotel_Delete = 96
        ''' <summary>
        ''' The Facilities_Hotel group (94–97) and the HotelFacilities group (196–199) are separate
        ''' groups with separate codes.
        ''' </summary>
        Facilities_Hotel_All = 97
        ''' <summary>
        ''' Facilities_Room (98–101) and RoomFacilities (200–203) are separate groups. Their rows
        ''' use the same display texts, so only the code tells them apart.
        ''' </summary>
        Facilities_Room_Add = 98
        Facilities_Room_Edit = 99
        Facilities_Room_Delete = 100
        Facilities_Room_All = 101
        Descriptions_Add = 102
        Descriptions_Edit = 103
        Descriptions_Delete = 104
        Descriptions_All = 105
        Suppliers_Add = 106
        Suppliers_Edit = 107
        Suppliers_Delete = 108
        Suppliers_All = 109
        ''' <summary>
        ''' ToursRates (110–114) is the first group with five members. ChangeApproval sits between
        ''' Delete and _All, so the group value is n + 4: 110 + 4 = 114.
        ''' </summary>
        ToursRates_Add = 110
        ToursRates_Edit = 111
        ToursRates_Delete = 112
        ToursRates_ChangeApproval = 113
        ToursRates_All = 114
        VisaRates_Add = 115
        VisaRates_Edit = 116
        VisaRates_Delete = 117
        VisaRates_ChangeApproval = 118
        VisaRates_All = 119
        AirportServicesRates_Add = 120
        AirportServicesRates_Edit = 121
        AirportServicesRates_Delete = 122
        AirportServicesRates_ChangeApproval = 123
        AirportServicesRates_All = 124
        AdditionalServicesRates_Add = 125
        AdditionalServicesRates_Edit = 126
        AdditionalServicesRates_Delete = 127
        AdditionalServicesRates_ChangeApproval = 128
        AdditionalServicesRates_All = 129
        ''' <summary>
        ''' TransferMasters (130–133) has only four members, with no ChangeApproval, even though it
        ''' sits between five-member rate groups. TransferRates therefore starts at 134, and its
        ''' _All value is 138.
        ''' </summary>
        TransferMasters_Add = 130
        TransferMasters_Edit = 131
        TransferMasters_Delete = 132
        TransferMasters_All = 133
        TransferRates_Add = 134
        TransferRates_Edit = 135
        TransferRates_Delete = 136
        TransferRates_ChangeApproval = 137
        TransferRates_All = 138
        ''' <summary>
        ''' HotelRateHeaders declares 139–143 here. Two more of its children, EditRates (281) and
        ''' Imported (333), are declared far below. BuildActionsTBl ties all of them to 143.
        ''' </summary>
        HotelRateHeaders_Add = 139
        HotelRateHeaders_Edit = 140
        HotelRateHeaders_Delete = 141
        HotelRateHeaders_ChangeApproval = 142
        HotelRateHeaders_All = 143
        ''' <summary>
        ''' VB identifiers are not case-sensitive, so _ADD here is the same kind of suffix as _Add
        ''' elsewhere. Declaring a second member spelled HotelCancellationPolicies_Add would be a
        ''' duplicate-name error, and callers may write either spelling for this member.
        ''' </summary>
        HotelCancellationPolicies_ADD = 144
        HotelCancellationPolicies_Edit = 145
        HotelCancellationPolicies_Delete = 146
        HotelCancellationPolicies_ChangeApproval = 147
        HotelCancellationPolicies_All = 148
        HotelAllocations_ADD = 149
        HotelAllocations_Edit = 150
        HotelAllocations_Delete = 151
        HotelAllocations_ChangeApproval = 152
        HotelAllocations_All = 153
        ''' <summary>
        ''' HotelStopSales declares 154–158 here. Its import action, 334, is the highest value in
        ''' the enum and is declared at the very end.
        ''' </summary>
        HotelStopSales_ADD = 154
        HotelStopSales_Edit = 155
        HotelStopSales_Delete = 156
        HotelStopSales_ChangeApproval = 157
        HotelStopSales_All = 158
        HotelSpecialEvents_ADD = 159
        HotelSpecialEvents_Edit = 160
        HotelSpecialEvents_Delete = 161
        HotelSpecialEvents_ChangeApproval = 162
        HotelSpecialEvents_All = 163
        HotelEarlyBird_Add = 164
        HotelEarlyBird_Edit = 165
        HotelEarlyBird_Delete = 166
        HotelEarlyBird_ChangeApproval = 167
        HotelEarlyBird_All = 168
        ''' <summary>
        ''' ExtraBeds (169–172) is a four-member group without ChangeApproval, placed among
        ''' five-member hotel rate groups. HotelStayPayOffers therefore starts at 173.
        ''' </summary>
        ExtraBeds_Add = 169
        ExtraBeds_Edit = 170
        ExtraBeds_Delete = 171
        ExtraBeds_All = 172
        HotelStayPayOffers_Add = 173
        HotelStayPayOffers_Edit = 174
        HotelStayPayOffers_Delete = 175
        HotelStayPayOffers_ChangeApproval = 176
        HotelStayPayOffers_All = 177
        HotelMealUpgrades_Add = 178
        HotelMealUpgrades_Edit = 179
        HotelMealUpgrades_Delete = 180
        HotelMealUpgrades_ChangeApproval = 181
        HotelMealUpgrades_All = 182
        HotelSupplements_Add = 183
        HotelSupplements_Edit = 184
        HotelSupplements_Delete = 185
        HotelSupplements_ChangeApproval = 186
        HotelSupplements_All = 187
        ''' <summary>
        ''' HotelRoomSetup (188–191) is numbered before HotelChildrenPolicies (192–195).
        ''' BuildActionsTBl adds the children-policy rows first.
        ''' </summary>
        HotelRoomSetup_Add = 188
        HotelRoomSetup_Edit = 189
        HotelRoomSetup_Delete = 190
        HotelRoomSetup_All = 191
        HotelChildrenPolicies_Add = 192
        HotelChildrenPolicies_Edit = 193
        HotelChildrenPolicies_Delete = 194
        HotelChildrenPolicies_All = 195
        HotelFacilities_Add = 196
        HotelFacilities_Edit = 197
        HotelFacilities_Delete = 198
        HotelFacilities_All = 199
        RoomFacilities_Add = 200
        RoomFacilities_Edit = 201
        RoomFacilities_Delete = 202
        RoomFacilities_All = 203
        ''' <summary>
        ''' RoomOccupancies (204–207) is numbered after the room facility groups. Its rows are added
        ''' in the rates part of BuildActionsTBl, between ExtraBeds and HotelStayPayOffers.
        ''' </summary>
        RoomOccupancies_Add = 204
        RoomOccupancies_Edit = 205
        RoomOccupancies_Delete = 206
        RoomOccupancies_All = 207
        ''' <summary>
        ''' The agent-related groups start at 208. Each takes four codes until the edit-only
        ''' HotelRoomCapacities group at 248–249.
        ''' </summary>
        Agents_Add = 208
        Agents_Edit = 209
        Agents_Delete = 210
        Agents_All = 211
        AgentWebAccess_Add = 212
        AgentWebAccess_Edit = 213
        AgentWebAccess_Delete = 214
        AgentWebAccess_All = 215
        MarkupPlans_Add = 216
        MarkupPlans_Edit = 217
        MarkupPlans_Delete = 218
        MarkupPlans_All = 219
        AgentDataFile_Add = 220
        AgentDataFile_Edit = 221
        AgentDataFile_Delete = 222
        AgentDataFile_All = 223
        ''' <summary>
        ''' MarkupAccomodation is the first of six markup groups covering 224–247. Each is its own
        ''' group under AllActions (0) rather than under MarkupPlans_All (219), because the tree has
        ''' only two levels.
        ''' </summary>
        MarkupAccomodation_Add = 224
        MarkupAccomodation_Edit = 225
        MarkupAccomodation_Delete = 226
        MarkupAccomodation_All = 227
        MarkupAdditionalServices_Add = 228
        MarkupAdditionalServices_Edit = 229
        MarkupAdditionalServices_Delete = 230
        MarkupAdditionalServices_All = 231
        MarkupAirport_Add = 232
        MarkupAirport_Edit = 233
        MarkupAirport_Delete = 234
        MarkupAirport_All = 235
        MarkupTours_Add = 236
        MarkupTours_Edit = 237
        MarkupTours_Delete = 238
        MarkupTours_All = 239
        MarkupTransfers_Add = 240
        MarkupTransfers_Edit = 241
        MarkupTransfers_Delete = 242
        MarkupTransfers_All = 243
        MarkupVisa_Add = 244
        MarkupVisa_Edit = 245
        MarkupVisa_Delete = 246
        MarkupVisa_All = 247
        ''' <summary>
        ''' This group has no Add or Delete member. Only 248 is placed under 249.
        ''' </summary>
        HotelRoomCapacities_Edit = 248
        HotelRoomCapacities_All = 249
        ''' <summary>
        ''' SalesMen starts at 250. HotelRoomCapacities used only two codes (248–249), so
        ''' SalesMen_All is 253.
        ''' </summary>
        SalesMen_Add = 250
        SalesMen_Edit = 251
        SalesMen_Delete = 252
        SalesMen_All = 253
        ''' <summary>
        ''' OrgChart lists chart, level and level-employee actions in that order. Each object has
        ''' Add, Edit and Delete (254–256, 257–259, 260–262), followed by the move action. That
        ''' makes eleven codes including OrgChart_All.
        ''' </summary>
        OrgChart_AddChart = 254
        OrgChart_EditChart = 255
        OrgChart_DeleteChart = 256
        OrgChart_AddLevel = 257
        OrgChart_EditLevel = 258
        OrgChart_DeleteLevel = 259
        OrgChart_AddLevelEmp = 260
        OrgChart_EditLevelEmp = 261
        OrgChart_DeleteLevelEmp = 262
        ''' <summary>
        ''' OrgChart is one flat group. The chart, level, employee and move actions (254–263) all
        ''' hang directly under OrgChart_All (264).
        ''' </summary>
        OrgChart_MoveLevelEmp = 263
        OrgChart_All = 264
        ''' <summary>
        ''' TariffTemplates (265–268) and PriceList (269–272) are separate top-level groups, as are
        ''' the PriceList sub-groups that follow.
        ''' </summary>
        TariffTemplates_Add = 265
        TariffTemplates_Edit = 266
        TariffTemplates_Delete = 267
        TariffTemplates_All = 268
        PriceList_Add = 269
        PriceList_Edit = 270
        PriceList_Delete = 271
        PriceList_All = 272
        PriceListTours_Add = 273
        PriceListTours_Edit = 274
        PriceListTours_Delete = 275
        PriceListTours_All = 276
        PriceListTransfers_Add = 277
        PriceListTransfers_Edit = 278
        PriceListTransfers_Delete = 279
        PriceListTransfers_All = 280
        ''' <summary>
        ''' Belongs to the HotelRateHeaders group even though it sits among the price list members.
        ''' The parent link comes from BuildActionsTBl, where 281 is placed under
        ''' HotelRateHeaders_All (143), and not from where the member appears here.
        ''' </summary>
        HotelRateHeaders_EditRates = 281
        ''' <summary>
        ''' PriceListVisaServices starts at 282, not 281, because 281 went to
        ''' HotelRateHeaders_EditRates. The price list sub-groups are therefore 273–276, 277–280,
        ''' 282–285 and 286–289.
        ''' </summary>
        PriceListVisaServices_Add = 282
        PriceListVisaServices_Edit = 283
        PriceListVisaServices_Delete = 284
        PriceListVisaServices_All = 285
        PriceListAirportServices_Add = 286
        PriceListAirportServices_Edit = 287
        PriceListAirportServices_Delete = 288
        PriceListAirportServices_All = 289
        ''' <summary>
        ''' Files covers 290–293. Its three status-change actions are declared later at 320–322 but
        ''' are still children of Files_All (293).
        ''' </summary>
        Files_Add = 290
        Files_Edit = 291
        Files_Delete = 292
        Files_All = 293
        ''' <summary>
        ''' FilesServices covers 294–297. The next value, 298, is a further child of 297, and 299
        ''' starts a new group.
        ''' </summary>
        FilesServices_Add = 294
        FilesServices_Edit = 295
        FilesServices_Delete = 296
        FilesServices_All = 297
        ''' <summary>
        ''' Because 298 belongs to FilesServices, the group that follows can begin at 299. That is
        ''' why Files_AgentsMoves_All lands just before its own children.
        ''' </summary>
        FilesServicesLogs_Add = 298
        ''' <summary>
        ''' Here the group value (299) is numbered ahead of its children (300–303), unlike most
        ''' groups where _All comes last.
        ''' </summary>
        Files_AgentsMoves_All = 299
        ''' <summary>
        ''' Despite the Files_ prefix, these four codes do not hang under Files_All (293). Tracing
        ''' 300 upward gives parent 299, whose parent is 0. Tracing 290 gives parent 293, whose
        ''' parent is 0.
        ''' </summary>
        Files_AgentsMoves_AddInvoice = 300
        Files_AgentsMoves_AddPayment = 301
        Files_AgentsMoves_DeleteInvoice = 302
        Files_AgentsMoves_DeletePayment = 303
        ''' <summary>
        ''' Branches (304–307) follows the agent moves and returns to the usual pattern of Add,
        ''' Edit, Delete, then _All.
        ''' </summary>
        Branches_Add = 304
        Branches_Edit = 305
        Branches_Delete = 306
        Branches_All = 307
        ''' <summary>
        ''' VouchersSerials (308–311) and Vouchers (329–332) are two separate groups, each with its
        ''' own _All value.
        ''' </summary>
        VouchersSerials_Add = 308
        VouchersSerials_Edit = 309
        VouchersSerials_Delete = 310
        VouchersSerials_All = 311
        CreditCards_Add = 312
        CreditCards_Edit = 313
        CreditCards_Delete = 314
        CreditCards_All = 315
        CostCenters_Add = 316
        CostCenters_Edit = 317
        CostCenters_Delete = 318
        CostCenters_All = 319
        ''' <summary>
        ''' These three members have no _All of their own. They are declared DocumentsPrinted,
        ''' PostedToAccounting, Reserved, which is not the order in which BuildActionsTBl adds their
        ''' rows.
        ''' </summary>
        Files_ChangeStatus_DocumentsPrinted = 320
        Files_ChangeStatus_PostedToAccounting = 321
        Files_ChangeStatus_Reserved = 322
        ''' <summary>
        ''' Passengers runs 323–328 with six members. ApplyVisa and IssuedVisa sit between Delete
        ''' and _All, so its group value is n + 5: 323 + 5 = 328.
        ''' </summary>
        Passengers_Add = 323
        Passengers_Edit = 324
        Passengers_Delete = 325
        Passengers_ApplyVisa = 326
        Passengers_IssuedVisa = 327
        Passengers_All = 328
        ''' <summary>
        ''' Vouchers (329–332) comes after Passengers, although BuildActionsTBl adds its rows before
        ''' CreditCards and CostCenters.
        ''' </summary>
        Vouchers_Add = 329
        Vouchers_Edit = 330
        Vouchers_Delete = 331
        Vouchers_All = 332
        ''' <summary>
        ''' 333 is placed under HotelRateHeaders_All (143) and 334 under HotelStopSales_All (158).
        ''' They are numbered after every earlier member, not next to their groups.
        ''' </summary>
        HotelRateHeaders_Imported = 333
        ''' <summary>
        ''' This is the highest value in the enum, so the next new member would take 335 unless a
        ''' gap is chosen on purpose.
        ''' </summary>
        HotelStopSales_Imported = 334
    End Enum

    ''' <summary>
    ''' Fills Initilization.actionTypeTbl with one row per action: display text, action code, parent
    ''' code. Group rows have parent AllActions (0), and each action row has its group's _All code
    ''' as parent.
    ''' </summary>
    Public Overrides Sub BuildActionsTBl()
        ' Runs first so the rows MainClass adds are kept and come before these. Leaving this call
        ' out would drop everything the base method adds.
        MyBase.BuildActionsTBl()
        ' DataRowCollection.Add fills columns by position. Each call must keep the order text,
        ' code, parent to match the table's columns, and passing more values than there are
        ' columns throws ArgumentException. Rows go into a table shared outside this instance. A
        ' second call to this method adds every row again, or throws ConstraintException if the
        ' table has a unique key on the code column.
        With Initilization.actionTypeTbl.Rows

            'Master Data

            .Add("All Hotels Actions", EnumActions.Hotels_All, EnumActions.AllActions)
            ' In every group below, the group row is added before its children. Keep that order
            ' when adding a group.
            .Add("Add Hotel", EnumActions.Hotels_Add, EnumActions.Hotels_All)
            ' Hotel rows go in the order Add, Delete, Edit, which gives codes 90, 92, 91. A row is
            ' linked to its group by the third value only, never by its position in the table.
            .Add("Delete Hotel", EnumActions.Hotels_Delete, EnumActions.Hotels_All)
            .Add("Edit Hotel", EnumActions.Hotels_Edit, EnumActions.Hotels_All)

            ' Airlines (1–4) is added after Hotels (90–93). Groups appear in the table in the
            ' order of these calls, so a row's position says nothing about its code.
            .Add("All Airline Actions", EnumActions.Airlines_All, EnumActions.AllActions)
            .Add("Add Airline", EnumActions.Airlines_Add, EnumActions.Airlines_All)
            .Add("Delete Airline", EnumActions.Airlines_Delete, EnumActions.Airlines_All)
            .Add("Edit Airline", EnumActions.Airlines_Edit, EnumActions.Airlines_All)

            .Add("All Airport Actions", EnumActions.Airports_All, EnumActions.AllActions)
            .Add("Add Airport", EnumActions.Airports_Add, EnumActions.Airports_All)
            .Add("Delete Airport", EnumActions.Airports_Delete, EnumActions.Airports_All)
            .Add("Edit Airport", EnumActions.Airports_Edit, EnumActions.Airports_All)

            .Add("All Area Actions", EnumActions.Areas_All, EnumActions.AllActions)
            .Add("Add Area", EnumActions.Areas_Add, EnumActions.Areas_All)
            .Add("Delete Area", EnumActions.Areas_Delete, EnumActions.Areas_All)
            .Add("Edit Area", EnumActions.Areas_Edit, EnumActions.Areas_All)

            .Add("All City Actions", EnumActions.Cities_All, EnumActions.AllActions)
            .Add("Add City", EnumActions.Cities_Add, EnumActions.Cities_All)
            .Add("Delete City", EnumActions.Cities_Delete, EnumActions.Cities_All)
            .Add("Edit City", EnumActions.Cities_Edit, EnumActions.Cities_All)

            .Add("All Country Actions", EnumActions.Countries_All, EnumActions.AllActions)
            .Add("Add Country", EnumActions.Countries_Add, EnumActions.Countries_All)
            .Add("Delete Country", EnumActions.Countries_Delete, EnumActions.Countries_All)
            .Add("Edit Country", EnumActions.Countries_Edit, EnumActions.Countries_All)

            ' Each display text is a literal typed here. It is not built from the enum member's
            ' name, so renaming a member leaves its text unchanged, and editing a text changes
            ' nothing else in the row.
            .Add("All Currency Actiosn", EnumActions.Currencies_All, EnumActions.AllActions)
            .Add("Add Currency", EnumActions.Currencies_Add, EnumActions.Currencies_All)
            .Add("Delete Currency", EnumActions.Currencies_Delete, EnumActions.Currencies_All)
            .Add("Edit Currency", EnumActions.Currencies_Edit, EnumActions.Currencies_All)

            .Add("All Hotel Type Actions", EnumActions.HotelTypes_All, EnumActions.AllActions)
            .Add("Add Hotel Type", EnumActions.HotelTypes_Add, EnumActions.HotelTypes_All)
            .Add("Delete Hotel Type", EnumActions.HotelTypes_Delete, EnumActions.HotelTypes_All)
            .Add("Edit Hotel Type", EnumActions.HotelTypes_Edit, EnumActions.HotelTypes_All)

            .Add("All Language Actions", EnumActions.Languages_All, EnumActions.AllActions)
            .Add("Add Language", EnumActions.Languages_Add, EnumActions.Languages_All)
            .Add("Delete Language", EnumActions.Languages_Delete, EnumActions.Languages_All)
            .Add("Edit Language", EnumActions.Languages_Edit, EnumActions.Languages_All)

            .Add("All Market Actions", EnumActions.Markets_All, EnumActions.AllActions)
            .Add("Add Market", EnumActions.Markets_Add, EnumActions.Markets_All)
            .Add("Delete Market", EnumActions.Markets_Delete, EnumActions.Markets_All)
            .Add("Edit Market", EnumActions.Markets_Edit, EnumActions.Markets_All)

            ' Only the second argument carries the code and only the third carries the parent. The
            ' wording of the group text, with or without "Actions", does not affect where the row
            ' sits in the tree.
            .Add("All Meal Plan", EnumActions.MealPlans_All, EnumActions.AllActions)
            .Add("Add Meal Plan", EnumActions.MealPlans_Add, EnumActions.MealPlans_All)
            .Add("Delete Meal Plan", EnumActions.MealPlans_Delete, EnumActions.MealPlans_All)
            .Add("Edit Meal Plan", EnumActions.MealPlans_Edit, EnumActions.MealPlans_All)

            .Add("All Rates Season Actions", EnumActions.RatesSeasons_All, EnumActions.AllActions)
            .Add("Add Rates Season", EnumActions.RatesSeasons_Add, EnumActions.RatesSeasons_All)
            .Add("Delete Rates Season", EnumActions.RatesSeasons_Delete, EnumActions.RatesSeasons_All)
            .Add("Edit Rates Season", EnumActions.RatesSeasons_Edit, EnumActions.RatesSeasons_All)

            .Add("All Room Type Actions", EnumActions.RoomTypes_All, EnumActions.AllActions)
            .Add("Add Room Type", EnumActions.RoomTypes_Add, EnumActions.RoomTypes_All)
            .Add("Delete Room Type", EnumActions.RoomTypes_Delete, EnumActions.RoomTypes_All)
            .Add("Edit Room Type", EnumActions.RoomTypes_Edit, EnumActions.RoomTypes_All)

            .Add("All Supplier Type Actions", EnumActions.SupplierTypes_All, EnumActions.AllActions)
            .Add("Add Supplier Type", EnumActions.SupplierTypes_Add, EnumActions.SupplierTypes_All)
            .Add("Delete Supplier Type", EnumActions.SupplierTypes_Delete, EnumActions.SupplierTypes_All)
            .Add("Edit Supplier Type", EnumActions.SupplierTypes_Edit, EnumActions.SupplierTypes_All)

            ' The Users group row (57) is added before its four children. Each child names 57 as
            ' its parent.
            .Add("All User Actions", EnumActions.Users_All, EnumActions.AllActions)
            .Add("Add User", EnumActions.Users_Add, EnumActions.Users_All)
            .Add("Delete User", EnumActions.Users_Delete, EnumActions.Users_All)
            .Add("Edit User", EnumActions.Users_Edit, EnumActions.Users_All)
            ' Users is the only master-data group with a fourth child row.
            .Add("Change User Password", EnumActions.Users_ChangePassword, EnumActions.Users_All)

            .Add("All Visa Type Actions", EnumActions.VisaTypes_All, EnumActions.AllActions)
            .Add("Add Visa Type", EnumActions.VisaTypes_Add, EnumActions.VisaTypes_All)
            .Add("Delete Visa Type", EnumActions.VisaTypes_Delete, EnumActions.VisaTypes_All)
            .Add("Edit Visa Type", EnumActions.VisaTypes_Edit, EnumActions.VisaTypes_All)

            .Add("All Additional Service Type Actions", EnumActions.AddServiceTypes_All, EnumActions.AllActions)
            .Add("Add Additional Service Type", EnumActions.AddServiceTypes_Add, EnumActions.AddServiceTypes_All)
            .Add("Delete Additional Service Type", EnumActions.AddServiceTypes_Delete, EnumActions.AddServiceTypes_All)
            .Add("Edit Additional Service Type", EnumActions.AddServiceTypes_Edit, EnumActions.AddServiceTypes_All)

            .Add("All Airport Service Type Actions", EnumActions.AirportServiceTypes_All, EnumActions.AllActions)
            .Add("Add Airport Service Type", EnumActions.AirportServiceTypes_Add, EnumActions.AirportServiceTypes_All)
            .Add("Delete Airport Service Type", EnumActions.AirportServiceTypes_Delete, EnumActions.AirportServiceTypes_All)
            .Add("Edit Airport Service Type", EnumActions.AirportServiceTypes_Edit, EnumActions.AirportServiceTypes_All)

            ' Tour definitions (74–77) are added before tour categories (70–73), the reverse of
            ' their code order.
            .Add("All Tour Definition Actions", EnumActions.ToursDefinitions_All, EnumActions.AllActions)
            .Add("Add Tour Definition", EnumActions.ToursDefinitions_Add, EnumActions.ToursDefinitions_All)
            .Add("Delete Tour Definition", EnumActions.ToursDefinitions_Delete, EnumActions.ToursDefinitions_All)
            .Add("Edit Tour Definition", EnumActions.ToursDefinitions_Edit, EnumActions.ToursDefinitions_All)

            .Add("All Tour Category Actions", EnumActions.ToursCategories_All, EnumActions.AllActions)
            .Add("Add Tour Category", EnumActions.ToursCategories_Add, EnumActions.ToursCategories_All)
            .Add("Delete Tour Category", EnumActions.ToursCategories_Delete, EnumActions.ToursCategories_All)
            .Add("Edit Tour Category", EnumActions.ToursCategories_Edit, EnumActions.ToursCategories_All)

            ' The Transfers_* codes (82–85) are shown as "Transfer Definition". When tracing a
            ' row, go by the enum member and not by the text.
            .Add("All Transfer Definition Actions", EnumActions.Transfers_All, EnumActions.AllActions)
            .Add("Add Transfer Definition", EnumActions.Transfers_Add, EnumActions.Transfers_All)
            .Add("Delete Transfer Definition", EnumActions.Transfers_Delete, EnumActions.Transfers_All)
            .Add("Edit Transfer Definition", EnumActions.Transfers_Edit, EnumActions.Transfers_All)

            .Add("All Transfer Category Actions", EnumActions.TransfersCategories_All, EnumActions.AllActions)
            .Add("Add Transfer Category", EnumActions.TransfersCategories_Add, EnumActions.TransfersCategories_All)
            .Add("Delete Transfer Category", EnumActions.TransfersCategories_Delete, EnumActions.TransfersCategories_All)
            .Add("Edit Transfer Category", EnumActions.TransfersCategories_Edit, EnumActions.TransfersCategories_All)

            .Add("All Visa Service Actions", EnumActions.VisaServices_All, EnumActions.AllActions)
            .Add("Add Visa Service", EnumActions.VisaServices_Add, EnumActions.VisaServices_All)
            .Add("Delete Visa Service", EnumActions.VisaServices_Delete, EnumActions.VisaServices_All)
            .Add("Edit Visa Service", EnumActions.VisaServices_Edit, EnumActions.VisaServices_All)

            ' From this group through Suppliers, children are added in the order Add, Edit,
            ' Delete. The earlier master-data groups use Add, Delete, Edit.
            .Add("All Hotel Facility Actions", EnumActions.Facilities_Hotel_All, EnumActions.AllActions)
            .Add("Add Hotel Facility", EnumActions.Facilities_Hotel_Add, EnumActions.Facilities_Hotel_All)
            .Add("Edit Hotel Facility", EnumActions.Facilities_Hotel_Edit, EnumActions.Facilities_Hotel_All)
            .Add("Delete Hotel Facility", EnumActions.Facilities_Hotel_Delete, EnumActions.Facilities_Hotel_All)

            ' This group row's text also appears on the RoomFacilities group row (203), and the
            ' children share texts too. "Add Room Facility" is 98 here and 200 there.
            .Add("All Room Facility Actions", EnumActions.Facilities_Room_All, EnumActions.AllActions)
            .Add("Add Room Facility", EnumActions.Facilities_Room_Add, EnumActions.Facilities_Room_All)
            .Add("Edit Room Facility", EnumActions.Facilities_Room_Edit, EnumActions.Facilities_Room_All)
            .Add("Delete Room Facility", EnumActions.Facilities_Room_Delete, EnumActions.Facilities_Room_All)

            .Add("All Description Actions", EnumActions.Descriptions_All, EnumActions.AllActions)
            .Add("Add Description", EnumActions.Descriptions_Add, EnumActions.Descriptions_All)
            .Add("Edit Description", EnumActions.Descriptions_Edit, EnumActions.Descriptions_All)
            .Add("Delete Description", EnumActions.Descriptions_Delete, EnumActions.Descriptions_All)

            ' Suppliers (106–109) is the last group under the Master Data heading. The rate groups
            ' follow.
            .Add("All Supplier Actions", EnumActions.Suppliers_All, EnumActions.AllActions)
            .Add("Add Supplier", EnumActions.Suppliers_Add, EnumActions.Suppliers_All)
            .Add("Edit Supplier", EnumActions.Suppliers_Edit, EnumActions.Suppliers_All)
            .Add("Delete Supplier", EnumActions.Suppliers_Delete, EnumActions.Suppliers_All)

            'Rates Data

            .Add("All Tour Rate Actions", EnumActions.ToursRates_All, EnumActions.AllActions)
            ' In the rate groups, children are added in the order Add, Edit, Delete and then
            ' ChangeApproval, matching their code order (110, 111, 112, 113).
            .Add("Add Tour Rate", EnumActions.ToursRates_Add, EnumActions.ToursRates_All)
            .Add("Edit Tour Rate", EnumActions.ToursRates_Edit, EnumActions.ToursRates_All)
            .Add("Delete Tour Rate", EnumActions.ToursRates_Delete, EnumActions.ToursRates_All)
            ' Rate groups add a fourth child, ChangeApproval, under the same _All parent as Add,
            ' Edit and Delete.
            .Add("Change Tour Rate Approval Status", EnumActions.ToursRates_ChangeApproval, EnumActions.ToursRates_All)

            ' VisaRates puts 115–118 under 119, following the same five-member pattern as
            ' ToursRates.
            .Add("All Visa Rate", EnumActions.VisaRates_All, EnumActions.AllActions)
            .Add("Add Visa Rate", EnumActions.VisaRates_Add, EnumActions.VisaRates_All)
            .Add("Edit Visa Rate", EnumActions.VisaRates_Edit, EnumActions.VisaRates_All)
            .Add("Delete Visa Rate", EnumActions.VisaRates_Delete, EnumActions.VisaRates_All)
            .Add("Change Visa Rate Approval Status", EnumActions.VisaRates_ChangeApproval, EnumActions.VisaRates_All)

            .Add("All Airport Services Rate Actions", EnumActions.AirportServicesRates_All, EnumActions.AllActions)
            .Add("Add Airport Services Rate", EnumActions.AirportServicesRates_Add, EnumActions.AirportServicesRates_All)
            .Add("Edit Airport Services Rate", EnumActions.AirportServicesRates_Edit, EnumActions.AirportServicesRates_All)
            .Add("Delete Airport Services Rate", EnumActions.AirportServicesRates_Delete, EnumActions.AirportServicesRates_All)
            .Add("Change Airport Services Rate Approval Status", EnumActions.AirportServicesRates_ChangeApproval, EnumActions.AirportServicesRates_All)

            .Add("All Additional Services Rate Actions", EnumActions.AdditionalServicesRates_All, EnumActions.AllActions)
            .Add("Add Additional Services Rate", EnumActions.AdditionalServicesRates_Add, EnumActions.AdditionalServicesRates_All)
            .Add("Edit Additional Services Rate", EnumActions.AdditionalServicesRates_Edit, EnumActions.AdditionalServicesRates_All)
            .Add("Delete Additional Services Rate", EnumActions.AdditionalServicesRates_Delete, EnumActions.AdditionalServicesRates_All)
            .Add("Change Additional Services Rate Approval Status", EnumActions.AdditionalServicesRates_ChangeApproval, EnumActions.AdditionalServicesRates_All)

            ' TransferMasters gets three child rows, not four, because the enum has no
            ' ChangeApproval member for it.
            .Add("All Transfer Master Actions", EnumActions.TransferMasters_All, EnumActions.AllActions)
            .Add("Add Transfer Master", EnumActions.TransferMasters_Add, EnumActions.TransferMasters_All)
            .Add("Edit Transfer Master", EnumActions.TransferMasters_Edit, EnumActions.TransferMasters_All)
            .Add("Delete Transfer Master", EnumActions.TransferMasters_Delete, EnumActions.TransferMasters_All)


            ' TransferRates puts 134–137 under 138. Its codes follow right after
            ' TransferMasters_All (133).
            .Add("All Transfer Rate Actions", EnumActions.TransferRates_All, EnumActions.AllActions)
            .Add("Add Transfer Rate", EnumActions.TransferRates_Add, EnumActions.TransferRates_All)
            .Add("Edit Transfer Rate", EnumActions.TransferRates_Edit, EnumActions.TransferRates_All)
            .Add("Delete Transfer Rate", EnumActions.TransferRates_Delete, EnumActions.TransferRates_All)
            .Add("Change Transfer Rate Approval Status", EnumActions.TransferRates_ChangeApproval, EnumActions.TransferRates_All)

            ' HotelRateHeaders ends up with six child rows: 139–142 here plus 281 and 333 below.
            ' All six name 143 as parent.
            .Add("All Hotel Rate Header Actions", EnumActions.HotelRateHeaders_All, EnumActions.AllActions)
            .Add("Add Hotel Rate Header", EnumActions.HotelRateHeaders_Add, EnumActions.HotelRateHeaders_All)
            .Add("Edit Hotel Rate Header", EnumActions.HotelRateHeaders_Edit, EnumActions.HotelRateHeaders_All)
            .Add("Delete Hotel Rate Header", EnumActions.HotelRateHeaders_Delete, EnumActions.HotelRateHeaders_All)
            .Add("Change Hotel Rate Header Approval Status", EnumActions.HotelRateHeaders_ChangeApproval, EnumActions.HotelRateHeaders_All)
            ' This row and the next hang under HotelRateHeaders_All (143) even though their codes
            ' are 281 and 333.
            .Add("Edit Hotel Rate Header Rates", EnumActions.HotelRateHeaders_EditRates, EnumActions.HotelRateHeaders_All)
            .Add("Import Hotel Rates", EnumActions.HotelRateHeaders_Imported, EnumActions.HotelRateHeaders_All)

            ' The _ADD members used in this group and the next three resolve to the values 144,
            ' 149, 154 and 159 declared above.
            .Add("All Hotel Cancellation Policy Actions", EnumActions.HotelCancellationPolicies_All, EnumActions.AllActions)
            .Add("Add Hotel Cancellation Policy", EnumActions.HotelCancellationPolicies_ADD, EnumActions.HotelCancellationPolicies_All)
            .Add("Edit Hotel Cancellation Policy", EnumActions.HotelCancellationPolicies_Edit, EnumActions.HotelCancellationPolicies_All)
            .Add("Delete Hotel Cancellation Policy", EnumActions.HotelCancellationPolicies_Delete, EnumActions.HotelCancellationPolicies_All)
            .Add("Change Hotel Cancellation Policy Approval Status", EnumActions.HotelCancellationPolicies_ChangeApproval, EnumActions.HotelCancellationPolicies_All)

            .Add("All Hotel Allocation Actions", EnumActions.HotelAllocations_All, EnumActions.AllActions)
            .Add("Add Hotel Allocation", EnumActions.HotelAllocations_ADD, EnumActions.HotelAllocations_All)
            .Add("Edit Hotel Allocation", EnumActions.HotelAllocations_Edit, EnumActions.HotelAllocations_All)
            .Add("Delete Hotel Allocation", EnumActions.HotelAllocations_Delete, EnumActions.HotelAllocations_All)
            .Add("Change Hotel Allocation Approval Status", EnumActions.HotelAllocations_ChangeApproval, EnumActions.HotelAllocations_All)

            ' HotelStopSales gets five child rows: 154–157 and the import action 334.
            .Add("All Hotel Stop Sale Actions", EnumActions.HotelStopSales_All, EnumActions.AllActions)
            .Add("Add Hotel Stop Sale", EnumActions.HotelStopSales_ADD, EnumActions.HotelStopSales_All)
            .Add("Edit Hotel Stop Sale", EnumActions.HotelStopSales_Edit, EnumActions.HotelStopSales_All)
            .Add("Delete Hotel Stop Sale", EnumActions.HotelStopSales_Delete, EnumActions.HotelStopSales_All)
            .Add("Change Hotel Stop Sale Approval Status", EnumActions.HotelStopSales_ChangeApproval, EnumActions.HotelStopSales_All)
            ' Code 334 goes under HotelStopSales_All (158), next to codes 154–157.
            .Add("Import Stop Sales Data", EnumActions.HotelStopSales_Imported, EnumActions.HotelStopSales_All)

            .Add("All Hotel Special Event Actions", EnumActions.HotelSpecialEvents_All, EnumActions.AllActions)
            .Add("Add Hotel Special Event", EnumActions.HotelSpecialEvents_ADD, EnumActions.HotelSpecialEvents_All)
            .Add("Edit Hotel Special Event", EnumActions.HotelSpecialEvents_Edit, EnumActions.HotelSpecialEvents_All)
            .Add("Delete Hotel Special Event", EnumActions.HotelSpecialEvents_Delete, EnumActions.HotelSpecialEvents_All)
            .Add("Change Hotel Special Event Approval Status", EnumActions.HotelSpecialEvents_ChangeApproval, EnumActions.HotelSpecialEvents_All)

            ' HotelEarlyBird puts 164–167 under 168, the last five-member group before the
            ' four-member ExtraBeds group.
            .Add("All Hotel Early Bird Actions", EnumActions.HotelEarlyBird_All, EnumActions.AllActions)
            .Add("Add Hotel Early Bird", EnumActions.HotelEarlyBird_Add, EnumActions.HotelEarlyBird_All)
            .Add("Edit Hotel Early Bird", EnumActions.HotelEarlyBird_Edit, EnumActions.HotelEarlyBird_All)
            .Add("Delete Hotel Early Bird", EnumActions.HotelEarlyBird_Delete, EnumActions.HotelEarlyBird_All)
            .Add("Change Hotel Early Bird Approval Status", EnumActions.HotelEarlyBird_ChangeApproval, EnumActions.HotelEarlyBird_All)

            ' ExtraBeds gets three child rows (169–171) under 172. Like TransferMasters, it has no
            ' approval row.
            .Add("All Hotel Extar Bed Service Type Actions", EnumActions.ExtraBeds_All, EnumActions.AllActions)
            .Add("Add Hotel Extar Bed Service Type", EnumActions.ExtraBeds_Add, EnumActions.ExtraBeds_All)
            .Add("Edit Hotel Extar Bed Service Type", EnumActions.ExtraBeds_Edit, EnumActions.ExtraBeds_All)
            .Add("Delete Hotel Extar Bed Service Type", EnumActions.ExtraBeds_Delete, EnumActions.ExtraBeds_All)

            ' This group's codes (204–207) are far higher than those of its neighbours. It is
            ' added here, between ExtraBeds (169–172) and HotelStayPayOffers (173–177), in the
            ' table's row order only.
            .Add("All Hotel Room Occupancy Service Type Actions", EnumActions.RoomOccupancies_All, EnumActions.AllActions)
            .Add("Add Hotel Room Occupancy Service Type", EnumActions.RoomOccupancies_Add, EnumActions.RoomOccupancies_All)
            .Add("Edit Hotel Room Occupancy Service Type", EnumActions.RoomOccupancies_Edit, EnumActions.RoomOccupancies_All)
            .Add("Delete Hotel Room Occupancy Service Type", EnumActions.RoomOccupancies_Delete, EnumActions.RoomOccupancies_All)


            ' HotelStayPayOffers (173–177) picks up the code order again right after ExtraBeds_All
            ' (172).
            .Add("All Hotel Stay Pay Offer Actions", EnumActions.HotelStayPayOffers_All, EnumActions.AllActions)
            .Add("Add Hotel Stay Pay Offer", EnumActions.HotelStayPayOffers_Add, EnumActions.HotelStayPayOffers_All)
            .Add("Edit Hotel Stay Pay Offer", EnumActions.HotelStayPayOffers_Edit, EnumActions.HotelStayPayOffers_All)
            .Add("Delete Hotel Stay Pay Offer", EnumActions.HotelStayPayOffers_Delete, EnumActions.HotelStayPayOffers_All)
            .Add("Change Hotel Stay Pay Offer Approval Status", EnumActions.HotelStayPayOffers_ChangeApproval, EnumActions.HotelStayPayOffers_All)

            .Add("All Hotel Meal Upgrade Actions", EnumActions.HotelMealUpgrades_All, EnumActions.AllActions)
            .Add("Add Hotel Meal Upgrade", EnumActions.HotelMealUpgrades_Add, EnumActions.HotelMealUpgrades_All)
            .Add("Edit Hotel Meal Upgrade", EnumActions.HotelMealUpgrades_Edit, EnumActions.HotelMealUpgrades_All)
            .Add("Delete Hotel Meal Upgrade", EnumActions.HotelMealUpgrades_Delete, EnumActions.HotelMealUpgrades_All)
            .Add("Change Hotel Meal Upgrades Approval Status", EnumActions.HotelMealUpgrades_ChangeApproval, EnumActions.HotelMealUpgrades_All)

            ' HotelSupplements puts 183–186 under 187. Its approval row is the last ChangeApproval
            ' child this method adds.
            .Add("All Hotel Supplment Actions", EnumActions.HotelSupplements_All, EnumActions.AllActions)
            .Add("Add Hotel Supplment", EnumActions.HotelSupplements_Add, EnumActions.HotelSupplements_All)
            .Add("Edit Hotel Supplment", EnumActions.HotelSupplements_Edit, EnumActions.HotelSupplements_All)
            .Add("Delete Hotel Supplment", EnumActions.HotelSupplements_Delete, EnumActions.HotelSupplements_All)
            .Add("Change Hotel Supplment Approval Status", EnumActions.HotelSupplements_ChangeApproval, EnumActions.HotelSupplements_All)

            ' HotelChildrenPolicies (192–195) is added before HotelRoomSetup (188–191). Neither
            ' group has an approval row.
            .Add("All Hotel Children Policy", EnumActions.HotelChildrenPolicies_All, EnumActions.AllActions)
            .Add("Add Hotel Children Policy", EnumActions.HotelChildrenPolicies_Add, EnumActions.HotelChildrenPolicies_All)
            .Add("Edit Hotel Children Policy", EnumActions.HotelChildrenPolicies_Edit, EnumActions.HotelChildrenPolicies_All)
            .Add("Delete Hotel Children Policy", EnumActions.HotelChildrenPolicies_Delete, EnumActions.HotelChildrenPolicies_All)

            .Add("All Hotel Room Setup", EnumActions.HotelRoomSetup_All, EnumActions.AllActions)
            .Add("Add Hotel Room Setup", EnumActions.HotelRoomSetup_Add, EnumActions.HotelRoomSetup_All)
            .Add("Edit Hotel Room Setup", EnumActions.HotelRoomSetup_Edit, EnumActions.HotelRoomSetup_All)
            .Add("Delete Hotel Room Setup", EnumActions.HotelRoomSetup_Delete, EnumActions.HotelRoomSetup_All)

            ' This group row has the same display text as the Facilities_Hotel group row. Only the
            ' codes, 199 versus 97, tell them apart, and the same is true of their children: "Add
            ' Hotel Facility" is 196 here and 94 there.
            .Add("All Hotel Facility Actions", EnumActions.HotelFacilities_All, EnumActions.AllActions)
            .Add("Add Hotel Facility", EnumActions.HotelFacilities_Add, EnumActions.HotelFacilities_All)
            .Add("Edit Hotel Facility", EnumActions.HotelFacilities_Edit, EnumActions.HotelFacilities_All)
            .Add("Delete Hotel Facility", EnumActions.HotelFacilities_Delete, EnumActions.HotelFacilities_All)

            ' The same pairing applies here. RoomFacilities (200–203) and Facilities_Room (98–101)
            ' have rows with identical texts but different codes and different parents.
            .Add("All Room Facility Actions", EnumActions.RoomFacilities_All, EnumActions.AllActions)
            .Add("Add Room Facility", EnumActions.RoomFacilities_Add, EnumActions.RoomFacilities_All)
            .Add("Edit Room Facility", EnumActions.RoomFacilities_Edit, EnumActions.RoomFacilities_All)
            .Add("Delete Room Facility", EnumActions.RoomFacilities_Delete, EnumActions.RoomFacilities_All)

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''''''''''''''''''''''''''''''''''' Actions Of Agents Modules ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


            'Agents Module
            .Add("All Agent Actions", EnumActions.Agents_All, EnumActions.AllActions)
            ' Every group in the agents part adds three children in the order Add, Edit, Delete,
            ' except HotelRoomCapacities and OrgChart.
            .Add("Add Agent", EnumActions.Agents_Add, EnumActions.Agents_All)
            .Add("Edit Agent", EnumActions.Agents_Edit, EnumActions.Agents_All)
            .Add("Delete Agent", EnumActions.Agents_Delete, EnumActions.Agents_All)

            .Add("All Agent Web Access Actions", EnumActions.AgentWebAccess_All, EnumActions.AllActions)
            .Add("Add Agent Web Access", EnumActions.AgentWebAccess_Add, EnumActions.AgentWebAccess_All)
            .Add("Edit Agent Web Access", EnumActions.AgentWebAccess_Edit, EnumActions.AgentWebAccess_All)
            .Add("Delete Agent Web Access", EnumActions.AgentWebAccess_Delete, EnumActions.AgentWebAccess_All)

            ' MarkupPlans (216–219) is a group of its own. The markup groups below are not placed
            ' under it.
            .Add("All Markup Plan Actions", EnumActions.MarkupPlans_All, EnumActions.AllActions)
            .Add("Add Markup Plan", EnumActions.MarkupPlans_Add, EnumActions.MarkupPlans_All)
            .Add("Edit Markup Plan", EnumActions.MarkupPlans_Edit, EnumActions.MarkupPlans_All)
            .Add("Delete Markup Plan", EnumActions.MarkupPlans_Delete, EnumActions.MarkupPlans_All)

            .Add("All Agent File Actions", EnumActions.AgentDataFile_All, EnumActions.AllActions)
            .Add("Add Agent File", EnumActions.AgentDataFile_Add, EnumActions.AgentDataFile_All)
            .Add("Edit Agent File", EnumActions.AgentDataFile_Edit, EnumActions.AgentDataFile_All)
            .Add("Delete Agent File", EnumActions.AgentDataFile_Delete, EnumActions.AgentDataFile_All)

            ' Each markup group from here down to MarkupVisa names AllActions (0) as its parent,
            ' so all of them sit beside MarkupPlans at the same level.
            .Add("All Markup Accomodation Actions", EnumActions.MarkupAccomodation_All, EnumActions.AllActions)
            .Add("Add Markup Accomodation", EnumActions.MarkupAccomodation_Add, EnumActions.MarkupAccomodation_All)
            .Add("Edit Markup Accomodation", EnumActions.MarkupAccomodation_Edit, EnumActions.MarkupAccomodation_All)
            .Add("Delete Markup Accomodation", EnumActions.MarkupAccomodation_Delete, EnumActions.MarkupAccomodation_All)

            .Add("All Markup Additional Service Actions", EnumActions.MarkupAdditionalServices_All, EnumActions.AllActions)
            .Add("Add Markup Additional Service", EnumActions.MarkupAdditionalServices_Add, EnumActions.MarkupAdditionalServices_All)
            .Add("Edit Markup Additional Service", EnumActions.MarkupAdditionalServices_Edit, EnumActions.MarkupAdditionalServices_All)
            .Add("Delete Markup Additional Service", EnumActions.MarkupAdditionalServices_Delete, EnumActions.MarkupAdditionalServices_All)

            .Add("All Markup Airport Actions", EnumActions.MarkupAirport_All, EnumActions.AllActions)
            .Add("Add Markup Airport", EnumActions.MarkupAirport_Add, EnumActions.MarkupAirport_All)
            .Add("Edit Markup Airport", EnumActions.MarkupAirport_Edit, EnumActions.MarkupAirport_All)
            .Add("Delete Markup Airport", EnumActions.MarkupAirport_Delete, EnumActions.MarkupAirport_All)

            .Add("All Markup Tour Actions", EnumActions.MarkupTours_All, EnumActions.AllActions)
            .Add("Add Markup Tour", EnumActions.MarkupTours_Add, EnumActions.MarkupTours_All)
            .Add("Edit Markup Tour", EnumActions.MarkupTours_Edit, EnumActions.MarkupTours_All)
            .Add("Delete Markup Tour", EnumActions.MarkupTours_Delete, EnumActions.MarkupTours_All)

            .Add("All Markup Transfer Actions", EnumActions.MarkupTransfers_All, EnumActions.AllActions)
            .Add("Add Markup Transfer", EnumActions.MarkupTransfers_Add, EnumActions.MarkupTransfers_All)
            .Add("Edit Markup Transfer", EnumActions.MarkupTransfers_Edit, EnumActions.MarkupTransfers_All)
            .Add("Delete Markup Transfer", EnumActions.MarkupTransfers_Delete, EnumActions.MarkupTransfers_All)

            .Add("All Markup Visa Actions", EnumActions.MarkupVisa_All, EnumActions.AllActions)
            .Add("Add Markup Visa", EnumActions.MarkupVisa_Add, EnumActions.MarkupVisa_All)
            .Add("Edit Markup Visa", EnumActions.MarkupVisa_Edit, EnumActions.MarkupVisa_All)
            .Add("Delete Markup Visa", EnumActions.MarkupVisa_Delete, EnumActions.MarkupVisa_All)

            .Add("All Hotel Room Capacities Actions", EnumActions.HotelRoomCapacities_All, EnumActions.AllActions)
            ' The only child of this group is Edit (248 under 249).
            .Add("Edit Hotel Room Capacities", EnumActions.HotelRoomCapacities_Edit, EnumActions.HotelRoomCapacities_All)

            ' SalesMen puts 250–252 under 253. The codes continue right after the two-code
            ' HotelRoomCapacities group.
            .Add("All Sales Men Actions", EnumActions.SalesMen_All, EnumActions.AllActions)
            .Add("Add Sales Man", EnumActions.SalesMen_Add, EnumActions.SalesMen_All)
            .Add("Edit Sales Man", EnumActions.SalesMen_Edit, EnumActions.SalesMen_All)
            .Add("Delete Sales Man", EnumActions.SalesMen_Delete, EnumActions.SalesMen_All)

            .Add("All Organization Chart Actions", EnumActions.OrgChart_All, EnumActions.AllActions)
            ' All ten org-chart actions share OrgChart_All as parent, so the tree has no separate
            ' level for charts, levels or employees.
            .Add("Add Organization Chart", EnumActions.OrgChart_AddChart, EnumActions.OrgChart_All)
            ' For charts, levels and employees, rows are added in the order Add, Delete, Edit. The
            ' codes run Add, Edit, Delete, so chart rows go in as 254, 256, 255.
            .Add("Delete Organization Chart", EnumActions.OrgChart_DeleteChart, EnumActions.OrgChart_All)
            .Add("Edit Organization Chart", EnumActions.OrgChart_EditChart, EnumActions.OrgChart_All)
            .Add("Add Org. Chart Level", EnumActions.OrgChart_AddLevel, EnumActions.OrgChart_All)
            .Add("Delete Org. Chart Level", EnumActions.OrgChart_DeleteLevel, EnumActions.OrgChart_All)
            .Add("Edit Org. Chart Level", EnumActions.OrgChart_EditLevel, EnumActions.OrgChart_All)
            .Add("Add Org. Chart Level Employee", EnumActions.OrgChart_AddLevelEmp, EnumActions.OrgChart_All)
            .Add("Delete Org. Chart Level Employee", EnumActions.OrgChart_DeleteLevelEmp, EnumActions.OrgChart_All)
            .Add("Edit Org. Chart Level Employee", EnumActions.OrgChart_EditLevelEmp, EnumActions.OrgChart_All)
            .Add("Move Employee From Level To Another", EnumActions.OrgChart_MoveLevelEmp, EnumActions.OrgChart_All)

            ' Price Lists And Templates Module ***************************************
            .Add("All Tariff Templates Actions", EnumActions.TariffTemplates_All, EnumActions.AllActions)
            ' TariffTemplates puts 265–267 under 268. It is the first group in the price list
            ' part.
            .Add("Add Tariff Template", EnumActions.TariffTemplates_Add, EnumActions.TariffTemplates_All)
            .Add("Edit Tariff Template", EnumActions.TariffTemplates_Edit, EnumActions.TariffTemplates_All)
            .Add("Delete Tariff Template", EnumActions.TariffTemplates_Delete, EnumActions.TariffTemplates_All)

            .Add("All Price List Actions", EnumActions.PriceList_All, EnumActions.AllActions)
            ' PriceList (269–272) has only its own three children. The price list tour, transfer,
            ' visa and airport groups below are separate top-level groups, not children of 272.
            .Add("Add Price List", EnumActions.PriceList_Add, EnumActions.PriceList_All)
            .Add("Edit Price List", EnumActions.PriceList_Edit, EnumActions.PriceList_All)
            .Add("Delete Price List", EnumActions.PriceList_Delete, EnumActions.PriceList_All)

            .Add("All Price List Tours Actions", EnumActions.PriceListTours_All, EnumActions.AllActions)
            .Add("Add Price List Tour", EnumActions.PriceListTours_Add, EnumActions.PriceListTours_All)
            .Add("Edit Price List Tour", EnumActions.PriceListTours_Edit, EnumActions.PriceListTours_All)
            .Add("Delete Price List Tour", EnumActions.PriceListTours_Delete, EnumActions.PriceListTours_All)

            .Add("All Price List Transfers Actions", EnumActions.PriceListTransfers_All, EnumActions.AllActions)
            .Add("Add Price List Transfer", EnumActions.PriceListTransfers_Add, EnumActions.PriceListTransfers_All)
            .Add("Edit Price List Transfer", EnumActions.PriceListTransfers_Edit, EnumActions.PriceListTransfers_All)
            .Add("Delete Price List Transfer", EnumActions.PriceListTransfers_Delete, EnumActions.PriceListTransfers_All)

            ' PriceListVisaServices puts 282–284 under 285, skipping 281, which was placed under
            ' HotelRateHeaders_All earlier in this method.
            .Add("All Price List Visa Services Actions", EnumActions.PriceListVisaServices_All, EnumActions.AllActions)
            .Add("Add Price List Visa Service", EnumActions.PriceListVisaServices_Add, EnumActions.PriceListVisaServices_All)
            .Add("Edit Price List Visa Service", EnumActions.PriceListVisaServices_Edit, EnumActions.PriceListVisaServices_All)
            .Add("Delete Price List Visa Service", EnumActions.PriceListVisaServices_Delete, EnumActions.PriceListVisaServices_All)

            .Add("All Price List Airport Services Actions", EnumActions.PriceListAirportServices_All, EnumActions.AllActions)
            .Add("Add Price List Airport Service", EnumActions.PriceListAirportServices_Add, EnumActions.PriceListAirportServices_All)
            .Add("Edit Price List Airport Service", EnumActions.PriceListAirportServices_Edit, EnumActions.PriceListAirportServices_All)
            .Add("Delete Price List Airport Service", EnumActions.PriceListAirportServices_Delete, EnumActions.PriceListAirportServices_All)
            ''''''''''''''''''''' Files Module '''''''''''''''''''''''''''''''''''
            .Add("All Files Actions", EnumActions.Files_All, EnumActions.AllActions)
            ' Files adds 290–292 under 293, then the status-change rows below.
            .Add("Add File", EnumActions.Files_Add, EnumActions.Files_All)
            .Add("Edit File", EnumActions.Files_Edit, EnumActions.Files_All)
            .Add("Delete File", EnumActions.Files_Delete, EnumActions.Files_All)
            ' The three status-change codes (320–322) are placed under Files_All (293), next to
            ' Files_Add, Files_Edit and Files_Delete (290–292).
            .Add("Change Status To Reserved", EnumActions.Files_ChangeStatus_Reserved, EnumActions.Files_All)
            ' Reserved (322) is added before DocumentsPrinted (320) and PostedToAccounting (321).
            ' All three share Files_All as parent, so this order only affects where they sit in
            ' the table.
            .Add("Change Status To Documents Printed", EnumActions.Files_ChangeStatus_DocumentsPrinted, EnumActions.Files_All)
            .Add("Change Status To Posted To Accounting", EnumActions.Files_ChangeStatus_PostedToAccounting, EnumActions.Files_All)

            '''''''''''''''''''''''''''''' Files services Module ''''''''''''''''''''''''''''''
            .Add("All Files Services Actions", EnumActions.FilesServices_All, EnumActions.AllActions)
            ' FilesServices puts 294–296 under 297, and the log row below joins the same parent.
            .Add("Add File Service", EnumActions.FilesServices_Add, EnumActions.FilesServices_All)
            .Add("Edit File Service", EnumActions.FilesServices_Edit, EnumActions.FilesServices_All)
            .Add("Delete File Service", EnumActions.FilesServices_Delete, EnumActions.FilesServices_All)
            ' The log action (298) hangs under FilesServices_All (297), not in a group of its own.
            .Add("Add File Service Log", EnumActions.FilesServicesLogs_Add, EnumActions.FilesServices_All)

            '/////////////////////////////////////// Agents Moves ////////////////////////////////////////////
            .Add("All Agents Moves (Invoices & Payments)", EnumActions.Files_AgentsMoves_All, EnumActions.AllActions)
            ' Parent here is Files_AgentsMoves_All (299), and the display texts are "Create & Post
            ' Invoice/Payment" and "Cancel Agent Invoices/Payments".
            .Add("Create & Post Invoice", EnumActions.Files_AgentsMoves_AddInvoice, EnumActions.Files_AgentsMoves_All)
            ' Invoice and payment rows alternate as Add then Delete, with codes 300, 301, 302, 303
            ' added in order.
            .Add("Create & Post Payment", EnumActions.Files_AgentsMoves_AddPayment, EnumActions.Files_AgentsMoves_All)
            .Add("Cancel Agent Invoices", EnumActions.Files_AgentsMoves_DeleteInvoice, EnumActions.Files_AgentsMoves_All)
            .Add("Cancel Agent Payments", EnumActions.Files_AgentsMoves_DeletePayment, EnumActions.Files_AgentsMoves_All)

            ' Branches (304–307) is added after the agent moves, matching its code order.
            .Add("All Branches Actions", EnumActions.Branches_All, EnumActions.AllActions)
            .Add("Add Branch", EnumActions.Branches_Add, EnumActions.Branches_All)
            .Add("Edit Branch", EnumActions.Branches_Edit, EnumActions.Branches_All)
            .Add("Delete Branch", EnumActions.Branches_Delete, EnumActions.Branches_All)

            ''''''''''''''''''''''''''''''' Vouhcers And Serials Actions ''''''''''''''''''''''''''''''''''''''''
            .Add("All Vouchers Serials Actions", EnumActions.VouchersSerials_All, EnumActions.AllActions)
            ' VouchersSerials puts 308–310 under 311. It is a separate group from Vouchers, whose
            ' codes come later.
            .Add("Add Vouchers Serial", EnumActions.VouchersSerials_Add, EnumActions.VouchersSerials_All)
            .Add("Edit Vouchers Serial", EnumActions.VouchersSerials_Edit, EnumActions.VouchersSerials_All)
            .Add("Delete Vouchers Serial", EnumActions.VouchersSerials_Delete, EnumActions.VouchersSerials_All)

            ' Vouchers (329–332) is added here, ahead of CreditCards (312–315) and CostCenters
            ' (316–319), which have lower codes.
            .Add("All Vouchers Actions", EnumActions.Vouchers_All, EnumActions.AllActions)
            .Add("Add Voucher", EnumActions.Vouchers_Add, EnumActions.Vouchers_All)
            .Add("Edit Voucher", EnumActions.Vouchers_Edit, EnumActions.Vouchers_All)
            .Add("Delete Voucher", EnumActions.Vouchers_Delete, EnumActions.Vouchers_All)

            .Add("All Credit Cards Actions", EnumActions.CreditCards_All, EnumActions.AllActions)
            .Add("Add Credit Card", EnumActions.CreditCards_Add, EnumActions.CreditCards_All)
            .Add("Edit Credit Card", EnumActions.CreditCards_Edit, EnumActions.CreditCards_All)
            .Add("Delete Credit Card", EnumActions.CreditCards_Delete, EnumActions.CreditCards_All)

            ' CostCenters puts 316–318 under 319. It is the last four-member group this method
            ' adds.
            .Add("All Cost Centers Actions", EnumActions.CostCenters_All, EnumActions.AllActions)
            .Add("Add Cost Center", EnumActions.CostCenters_Add, EnumActions.CostCenters_All)
            .Add("Edit Cost Center", EnumActions.CostCenters_Edit, EnumActions.CostCenters_All)
            .Add("Delete cost Center", EnumActions.CostCenters_Delete, EnumActions.CostCenters_All)

            .Add("All Passengers Actions", EnumActions.Passengers_All, EnumActions.AllActions)
            ' Passengers is the last group added. It takes five child rows (323–327) under 328,
            ' and they are added in the same order as their codes.
            .Add("Add New Passenger", EnumActions.Passengers_Add, EnumActions.Passengers_All)
            .Add("Edit Passenger", EnumActions.Passengers_Edit, EnumActions.Passengers_All)
            .Add("Delete Passenger", EnumActions.Passengers_Delete, EnumActions.Passengers_All)
            .Add("Apply Visa For Passenger", EnumActions.Passengers_ApplyVisa, EnumActions.Passengers_All)
            ' Passenger visa actions (326, 327) are children of Passengers_All (328) like Add,
            ' Edit and Delete.
            .Add("Issued Visa For Passenger", EnumActions.Passengers_IssuedVisa, EnumActions.Passengers_All)

        End With
    End Sub

    ''' <summary>
    ''' Typed wrapper over the shared logger. Taking EnumActions means callers of this class can
    ''' only pass codes declared above. All arguments are handed on unchanged and in the same order.
    ''' </summary>
    Public Sub AddNewEvent(ByVal actionType As EnumActions, ByVal desc As String, ByVal sideCode As Integer,
                           ByVal transID As Integer, ByVal rawData As Object, ByVal rawDataType As GlobalFunctions.EnumRawDataType,
                           ByVal details As List(Of Pairs), Optional ByRef DBTrans As SqlTransaction = Nothing)
        ' The call is qualified because GlobalFunctions is imported and this class has a member
        ' with the same name. VB looks up class members before imported names, so an unqualified
        ' AddNewEvent here would call this method again and never end. DBTrans is ByRef all the
        ' way through, so if the shared function assigns to it, the caller's variable changes.
        ' When the caller leaves it out, Nothing is passed.
        ActionsLog.GlobalFunctions.AddNewEvent(actionType, desc, sideCode, transID, rawData, rawDataType, details, DBTrans)
    End Sub

    ''' <summary>
    ''' Sidecode comes first and OldsideCode second, and GlobalFunctions.MoveEvent receives them in
    ''' that same order. Swapping the two arguments at a call site still compiles, because both are
    ''' Integer.
    ''' </summary>
    Public Sub MoveEvent(ByVal Sidecode As Integer, ByVal OldsideCode As Integer, ByVal actionType As EnumActions,
                         Optional ByRef DBTrans As SqlTransaction = Nothing)
        ' Qualified for the same reason as in AddNewEvent: an unqualified name would bind to this
        ' method and recurse.
        ActionsLog.GlobalFunctions.MoveEvent(Sidecode, OldsideCode, actionType, DBTrans)
    End Sub

End Class
