' The generated parts of the MCServices proxy that the repository lacks: the Completed delegates,
' the ...CompletedEventArgs of the operations Reference.vb does not hold, and the data contracts the
' operations carry. Written from Service.vb, the way the proxy generator lays them out.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MCServices

#Region "Delegates"

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEntitiesTBlCompletedEventHandler(ByVal sender As Object, ByVal e As GetEntitiesTBlCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetValidityCompletedEventHandler(ByVal sender As Object, ByVal e As GetValidityCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub UpdateVirginStatusCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateVirginStatusCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetVirginStatusCompletedEventHandler(ByVal sender As Object, ByVal e As GetVirginStatusCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetActivationInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetActivationInfoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Login_PayrollWorkersCompletedEventHandler(ByVal sender As Object, ByVal e As Login_PayrollWorkersCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub ChangePassword_PayrollWorkerCompletedEventHandler(ByVal sender As Object, ByVal e As ChangePassword_PayrollWorkerCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub AddMyRequest_VacationCompletedEventHandler(ByVal sender As Object, ByVal e As AddMyRequest_VacationCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub AddMyRequest_Vacation_WithExceptionStrCompletedEventHandler(ByVal sender As Object, ByVal e As AddMyRequest_Vacation_WithExceptionStrCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub AddMyRequest_PermissionCompletedEventHandler(ByVal sender As Object, ByVal e As AddMyRequest_PermissionCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub AddMyRequest_MissionCompletedEventHandler(ByVal sender As Object, ByVal e As AddMyRequest_MissionCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeRequests_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeRequests_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub CancelMyRequest_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As CancelMyRequest_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetAllPermissionInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllPermissionInfoCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub EditEmployeePersonalData_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As EditEmployeePersonalData_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetManagerWebRequests_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetManagerWebRequests_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub ManagerApproveTheRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ManagerApproveTheRequestCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub ManagerRejectTheRequestCompletedEventHandler(ByVal sender As Object, ByVal e As ManagerRejectTheRequestCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeAttendanceLogs_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeAttendanceLogs_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployee_Available_VacationsCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployee_Available_VacationsCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeVacations_GroupedSummaryCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeVacations_GroupedSummaryCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeLoans_WebPortal_NewCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeLoans_WebPortal_NewCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeDefaultArrivalDepartureCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeDefaultArrivalDepartureCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeFamilies_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeFamilies_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeBasicData_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeBasicData_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeJobDetails_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeJobDetails_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeShifts_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeShifts_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeeOfficialPapers_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeeOfficialPapers_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetEmployeesData_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmployeesData_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub DownloadOfficialPaper_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As DownloadOfficialPaper_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetMaxPermissionDurationMinutesCompletedEventHandler(ByVal sender As Object, ByVal e As GetMaxPermissionDurationMinutesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub ImportMobileTrackingDataCompletedEventHandler(ByVal sender As Object, ByVal e As ImportMobileTrackingDataCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub ImportMobileTrackingData_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As ImportMobileTrackingData_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetMobileTrackingDataTbl_WebPortalCompletedEventHandler(ByVal sender As Object, ByVal e As GetMobileTrackingDataTbl_WebPortalCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Get_Employees_NotExistingCompletedEventHandler(ByVal sender As Object, ByVal e As Get_Employees_NotExistingCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Get_Employees_NotificationsCompletedEventHandler(ByVal sender As Object, ByVal e As Get_Employees_NotificationsCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Get_WorkersLogsCompletedEventHandler(ByVal sender As Object, ByVal e As Get_WorkersLogsCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Get_Employee_WorkerLog_AttachmentCompletedEventHandler(ByVal sender As Object, ByVal e As Get_Employee_WorkerLog_AttachmentCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub DeleteTimeSheet_ProjectCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteTimeSheet_ProjectCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub SaveTimeSheet_ProjectCompletedEventHandler(ByVal sender As Object, ByVal e As SaveTimeSheet_ProjectCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Get_TimeSheetProjects_DataTableCompletedEventHandler(ByVal sender As Object, ByVal e As Get_TimeSheetProjects_DataTableCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub DeleteTimeSheet_WorkTypeCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteTimeSheet_WorkTypeCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub SaveTimeSheet_WorkTypeCompletedEventHandler(ByVal sender As Object, ByVal e As SaveTimeSheet_WorkTypeCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub Get_TimeSheetWorkTypes_DataTableCompletedEventHandler(ByVal sender As Object, ByVal e As Get_TimeSheetWorkTypes_DataTableCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetZallevexDiffClassCompletedEventHandler(ByVal sender As Object, ByVal e As GetZallevexDiffClassCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetZallevexDiffClass_WithServerSelectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetZallevexDiffClass_WithServerSelectionCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub KnowEnumsCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub GetCompressedFileCompletedEventHandler(ByVal sender As Object, ByVal e As GetCompressedFileCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0")>  _
    Public Delegate Sub SendInstantEmailCompletedEventHandler(ByVal sender As Object, ByVal e As SendInstantEmailCompletedEventArgs)
#End Region

#Region "Event arguments"

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEntitiesTBlCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the values unpacked from the service's response. Only element 0, the operation's
        ''' return value, is read, by Result below. The same field, constructor and Result pattern
        ''' repeats in each event-args class in this region, so a change to one class usually
        ''' belongs in all of them.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly can build one. The exception, cancelled flag and
        ''' user state go to AsyncCompletedEventArgs, which exposes them as Error, Cancelled and
        ''' UserState for the Completed handler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' VB requires the base constructor call to be the first statement, so the error and
            ' cancel state exist before the results are stored.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array reference, not a copy. A later change to element 0 by
            ' whoever holds the array is seen by Result.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' The base class throws here instead of returning: a TargetInvocationException
                ' wrapping Error if the call failed, or an InvalidOperationException if it was
                ' cancelled. A handler should test e.Error and e.Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' Throws InvalidCastException if element 0 is not a DataTable. A Nothing element
                ' comes back as Nothing. A Nothing array raises NullReferenceException, and an
                ' empty one raises IndexOutOfRangeException.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetValidityCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to hold the service's Integer answer.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Same construction as the other event-args classes. Only the declared type of Result
        ''' differs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored as given. No check is made that the array is non-empty or that element 0 is
            ' numeric.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Failure or cancellation throws before the array is touched, so Result never
                ' yields a stale value from a failed call.
                Me.RaiseExceptionIfNecessary
                ' VB's conversion to Integer turns a Nothing element into 0. A handler therefore
                ' cannot tell a missing value from a real zero by Result alone.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class UpdateVirginStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 carries the Boolean outcome of the update.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Built only inside this assembly. Handlers receive it through
        ''' UpdateVirginStatusCompletedEventHandler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Kept by reference; Result reads it lazily on each access.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Each read of Result repeats this check, so every access throws again for a
                ' failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element converts to False under VB rules. False can mean either "not
                ' updated" or "no value came back".
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetVirginStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 holds the status, unpacked from the response as an EnumVirginStatus value or
        ''' its number.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Error, cancel flag and user state pass straight through to the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No validation at construction; problems surface only when Result is read.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As EnumVirginStatus
            Get
                ' Throws for errors or cancellation before any conversion is tried.
                Me.RaiseExceptionIfNecessary
                ' The conversion goes through the enum's Integer base. Nothing becomes 0, which is
                ' Virgin. A number with no matching member comes back as an undefined enum value
                ' rather than an error.
                Return CType(Me.results(0),EnumVirginStatus)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetActivationInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be an MCActivationInfo, a class declared with no members in
        ''' this file.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Same signature as every other constructor here, so one completion path can build any of
        ''' them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Reference copy only; the MCActivationInfo object inside the array is shared with the
            ' caller.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As MCActivationInfo
            Get
                ' Guards Result exactly as in the other classes.
                Me.RaiseExceptionIfNecessary
                ' A reference-type cast, so Nothing passes through and a handler must null-check
                ' the returned object.
                Return CType(Me.results(0),MCActivationInfo)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class Login_PayrollWorkersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to hold a LoginInfo_PRWorkers object.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend visibility keeps construction inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored without inspection of its length or contents.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As LoginInfo_PRWorkers
            Get
                ' A failed login call surfaces here as a TargetInvocationException, not as a
                ' Nothing result.
                Me.RaiseExceptionIfNecessary
                ' Nothing comes back unchanged. Any other type in element 0 raises
                ' InvalidCastException.
                Return CType(Me.results(0),LoginInfo_PRWorkers)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ChangePassword_PayrollWorkerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 holds the Boolean answer of the password change.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Same three base arguments as the other classes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is only read, never modified, by this class.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Cancellation throws InvalidOperationException here, so a cancelled change never
                ' reads as False.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element converts to False. A string "True" or "False" would also
                ' convert under VB's Boolean rules.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AddMyRequest_VacationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 holds the Boolean reply to adding the vacation request.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Built only within this assembly for AddMyRequest_VacationCompletedEventHandler.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Retained as is for the Result getter.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws on Error or Cancelled before the cast is attempted.
                Me.RaiseExceptionIfNecessary
                ' Missing value reads as False, the same as a refusal.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AddMyRequest_Vacation_WithExceptionStrCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be a String, so the operation's outcome arrives as text.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Mirrors the Boolean-returning vacation variant; only the Result type differs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored by reference without checks.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' A transport or server fault still throws here; a non-throwing Result means the
                ' call completed.
                Me.RaiseExceptionIfNecessary
                ' VB's String conversion returns Nothing for a Nothing element, so callers must
                ' allow for Nothing as well as empty text.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AddMyRequest_PermissionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 holds the outcome, a number or an EnumAddPermissionResult.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Error, cancel and user state pass through unchanged.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No conversion at construction; it happens on each Result read.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As EnumAddPermissionResult
            Get
                ' Throws for failed or cancelled calls, so Result never yields a value for them.
                Me.RaiseExceptionIfNecessary
                ' Converted through Integer: Nothing becomes 0, which is Success, the only
                ' declared member. Any other number is returned as an undefined enum value.
                Return CType(Me.results(0),EnumAddPermissionResult)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AddMyRequest_MissionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 holds the Boolean reply for the mission request.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Same shape as the vacation and permission request classes above.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Kept by reference for Result.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Check first; a faulted call throws rather than reading as False.
                Me.RaiseExceptionIfNecessary
                ' Nothing converts to False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeRequests_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be the DataTable of the employee's requests.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Built only inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The DataTable inside is shared, not cloned; edits a handler makes to it are visible
            ' to any other holder of the array.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Throws on error or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through; a handler binding the table should null-check it.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CancelMyRequest_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 holds the Boolean reply for the cancel request.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Standard constructor shape; the userState given to the async call returns as UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored for lazy reading.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Re-checked on every read of Result.
                Me.RaiseExceptionIfNecessary
                ' Nothing reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetAllPermissionInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be a PermissionInfo object.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Same three base arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The PermissionInfo reference is shared with the caller.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As PermissionInfo
            Get
                ' Faults throw before the cast.
                Me.RaiseExceptionIfNecessary
                ' A reference cast: Nothing passes, a wrong type throws InvalidCastException.
                Return CType(Me.results(0),PermissionInfo)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class EditEmployeePersonalData_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 holds the Boolean reply for the personal-data edit.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Construction stays inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No validation here.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws for Error or Cancelled.
                Me.RaiseExceptionIfNecessary
                ' False covers both an explicit false reply and a Nothing element.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetManagerWebRequests_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be a DataSet, not a single DataTable, so a handler reads its
        ''' Tables collection.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Same signature as the DataTable-returning classes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The DataSet is shared by reference.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Global.System.Data.DataSet
            Get
                ' Throws for failed or cancelled calls.
                Me.RaiseExceptionIfNecessary
                ' The Global prefix resolves System.Data from the root namespace, so a nested
                ' namespace named System cannot capture the name. Nothing passes through.
                Return CType(Me.results(0),Global.System.Data.DataSet)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ManagerApproveTheRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 holds the Boolean reply to the approval.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Built only in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Retained as given.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A fault throws here, so a caught exception means the approval outcome is
                ' unknown, not refused.
                Me.RaiseExceptionIfNecessary
                ' Nothing reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ManagerRejectTheRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 holds the Boolean reply to the rejection.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Pairs with the approval class above; same construction.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored by reference.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws before converting.
                Me.RaiseExceptionIfNecessary
                ' Nothing reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeAttendanceLogs_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be the attendance DataTable.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Same base arguments as the others.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Table shared, not copied.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Throws on error or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through; another type throws InvalidCastException.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployee_Available_VacationsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be the DataTable of available vacations.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Construction limited to this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No length check on the array.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Throws before the array is indexed, so an empty array on a failed call is never
                ' reached.
                Me.RaiseExceptionIfNecessary
                ' Reference cast; Nothing is returned as Nothing.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeVacations_GroupedSummaryCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be the grouped summary DataTable.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Standard constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Shared reference.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Throws for Error or Cancelled.
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeLoans_WebPortal_NewCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be the loans DataTable.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Same shape as every other class here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored as given.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Throws for faults.
                Me.RaiseExceptionIfNecessary
                ' Wrong type raises InvalidCastException.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeDefaultArrivalDepartureCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be an ArrivalAndDeparture object, declared below with no
        ''' members.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Built only inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Object reference shared with the caller.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As ArrivalAndDeparture
            Get
                ' Throws for Error or Cancelled.
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through; a handler must null-check before use.
                Return CType(Me.results(0),ArrivalAndDeparture)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeFamilies_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be the families DataTable.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Standard constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Kept by reference.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Throws on faults.
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeBasicData_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be the basic-data DataTable.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend construction, same as the rest.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No checks at construction.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Throws on faults.
                Me.RaiseExceptionIfNecessary
                ' Reference cast as in the other DataTable results.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeJobDetails_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be a DataSet of job details, so several tables may arrive
        ''' together.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Same signature as the other DataSet-returning class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' DataSet shared, not cloned.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As Global.System.Data.DataSet
            Get
                ' Throws for Error or Cancelled.
                Me.RaiseExceptionIfNecessary
                ' Global-qualified like the other DataSet result; Nothing passes through.
                Return CType(Me.results(0),Global.System.Data.DataSet)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeShifts_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be the shifts DataTable.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Standard constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored by reference.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Throws on faults.
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetEmployeeOfficialPapers_WebPortalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is expected to be the DataTable listing official papers.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Standard constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored as given.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Throws for Error or Cancelled.
                Me.RaiseExceptionIfNecessary
                ' Reference cast; Nothing passes, a wrong type throws InvalidCastException.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
#End Region
#Region "Data contracts"
    ' The types the operations carry on the wire, in the service's namespace. Only DiffClass and
    ' EnumTables are read by the code; the rest carry the members their names call for.

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Partial Public Class DiffClass
        ''' <summary>The changed rows: a DataSet written as XML and gzipped (GZip.UnzipDataset reads it).</summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Bytes() As Byte
        ''' <summary>The table's key after these changes; sent back on the next call.</summary>
        Public NewKeyValue As String
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1586.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumTables
        ''' <summary>
        ''' Implicit value 0. XmlSerializer writes an enum by member name, so renaming a member
        ''' changes what goes on the wire.
        ''' </summary>
        Items
        ''' <summary>
        ''' Implicit value 1; reordering the members would shift the numbers but not the serialized
        ''' names.
        ''' </summary>
        Clients
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumVirginStatus
        ''' <summary>
        ''' Sole member, value 0, so a Nothing or zero result in GetVirginStatusCompletedEventArgs
        ''' reads as this.
        ''' </summary>
        Virgin
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Partial Public Class MCActivationInfo
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Partial Public Class LoginInfo_PRWorkers
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Partial Public Class PermissionInfo
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Partial Public Class ArrivalAndDeparture
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Partial Public Class FileInfo
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Partial Public Class SaveResult
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Partial Public Class WorkerInfo
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumPermTypes
        ''' <summary>
        ''' Sole member, value 0; any other value the service sends by name would fail XML
        ''' deserialization.
        ''' </summary>
        Permission
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumAddPermissionResult
        ''' <summary>
        ''' Value 0, so a Nothing element in AddMyRequest_PermissionCompletedEventArgs.Result also
        ''' reads as Success.
        ''' </summary>
        Success
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum WebRequestsTypes
        ''' <summary>
        ''' Vacation is 0, Permission 1, Mission 2.
        ''' </summary>
        Vacation
        ''' <summary>
        ''' Same members as EnumWebRequestsTypes, but the two are distinct types and need a cast
        ''' between them.
        ''' </summary>
        Permission
        ''' <summary>
        ''' Last member, value 2.
        ''' </summary>
        Mission
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumWebRequestsTypes
        ''' <summary>
        ''' Values match WebRequestsTypes member for member: 0, 1, 2.
        ''' </summary>
        Vacation
        ''' <summary>
        ''' Value 1.
        ''' </summary>
        Permission
        ''' <summary>
        ''' Value 2.
        ''' </summary>
        Mission
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumWebRequestsStatus
        ''' <summary>
        ''' Sole member, value 0.
        ''' </summary>
        Pending
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumDayStatus
        ''' <summary>
        ''' Sole member, value 0.
        ''' </summary>
        WorkDay
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumGender
        ''' <summary>
        ''' Value 0, the default of an unset EnumGender field.
        ''' </summary>
        Male
        ''' <summary>
        ''' Value 1.
        ''' </summary>
        Female
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumRelationship
        ''' <summary>
        ''' Sole member, value 0.
        ''' </summary>
        Spouse
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumReportType
        ''' <summary>
        ''' Sole member, value 0.
        ''' </summary>
        Daily
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumEmpoyee_IDType
        ''' <summary>
        ''' Sole member, value 0; the type name is used as written on the wire.
        ''' </summary>
        NationalID
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumDeleteTS_Project
        ''' <summary>
        ''' Value 0. Without XmlEnumAttribute the serialized name is the member name exactly,
        ''' trailing underscore included.
        ''' </summary>
        Error_
        ''' <summary>
        ''' Value 1.
        ''' </summary>
        Success
    End Enum

    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Enum EnumDeleteTS_WorkType
        ''' <summary>
        ''' Value 0, named the same as in EnumDeleteTS_Project but a separate type.
        ''' </summary>
        Error_
        ''' <summary>
        ''' Value 1.
        ''' </summary>
        Success
    End Enum
#End Region

End Namespace
