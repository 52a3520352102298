Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MCServices

    ''' <summary>
    ''' Client for the remote HR and payroll SOAP service. Each operation comes in three forms: a
    ''' blocking method, two ...Async overloads, and a matching Completed event. The binding name
    ''' and the namespace in these attributes must match the service description exactly, including
    ''' the trailing slash. If they differ, the service does not recognise the requests and answers
    ''' with a SOAP fault. DebuggerStepThrough makes the debugger step over every member of this
    ''' class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1586.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://MCServices.softexsw.info/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' One completion callback per operation. Each field stays Nothing until the first ...Async
        ''' call for its operation. From then on it is reused by every later async call of that
        ''' operation on this instance.
        ''' </summary>
        Private GetEntitiesTBlOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by the six-argument GetValidityAsync the first time it runs, and wraps
        ''' OnGetValidityOperationCompleted. The three-argument overload reaches it only through
        ''' that method.
        ''' </summary>
        Private GetValidityOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Created by the five-argument UpdateVirginStatusAsync and bound to
        ''' OnUpdateVirginStatusOperationCompleted. That routine turns the finished call into an
        ''' UpdateVirginStatusCompleted event.
        ''' </summary>
        Private UpdateVirginStatusOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Holds the delegate for OnGetVirginStatusOperationCompleted once GetVirginStatusAsync
        ''' with a userState has run.
        ''' </summary>
        Private GetVirginStatusOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by GetActivationInfoAsync with a userState. Its target is
        ''' OnGetActivationInfoOperationCompleted, which raises GetActivationInfoCompleted.
        ''' </summary>
        Private GetActivationInfoOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Bound to OnLogin_PayrollWorkersOperationCompleted by the six-argument
        ''' Login_PayrollWorkersAsync. It is shared by every later login call on this client.
        ''' </summary>
        Private Login_PayrollWorkersOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps OnChangePassword_PayrollWorkerOperationCompleted. It is assigned on the first
        ''' ChangePassword_PayrollWorkerAsync call that carries a userState.
        ''' </summary>
        Private ChangePassword_PayrollWorkerOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps OnAddMyRequest_VacationOperationCompleted. It is assigned by the fifteen-argument
        ''' AddMyRequest_VacationAsync.
        ''' </summary>
        Private AddMyRequest_VacationOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Its own field, separate from the plain vacation request, so each of the two operations
        ''' raises only its own Completed event.
        ''' </summary>
        Private AddMyRequest_Vacation_WithExceptionStrOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by the twelve-argument AddMyRequest_PermissionAsync and bound to
        ''' OnAddMyRequest_PermissionOperationCompleted.
        ''' </summary>
        Private AddMyRequest_PermissionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Bound to OnAddMyRequest_MissionOperationCompleted by the thirteen-argument
        ''' AddMyRequest_MissionAsync.
        ''' </summary>
        Private AddMyRequest_MissionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Used only by GetEmployeeRequests_WebPortalAsync. It points at the routine that raises
        ''' GetEmployeeRequests_WebPortalCompleted.
        ''' </summary>
        Private GetEmployeeRequests_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by CancelMyRequest_WebPortalAsync with a userState. It has nothing to do with
        ''' CancelAsync, which aborts pending client calls rather than cancelling a request on the
        ''' service.
        ''' </summary>
        Private CancelMyRequest_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps OnGetAllPermissionInfoOperationCompleted. It is assigned by the six-argument
        ''' GetAllPermissionInfoAsync.
        ''' </summary>
        Private GetAllPermissionInfoOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Bound by the sixteen-argument EditEmployeePersonalData_WebPortalAsync to the routine
        ''' that raises EditEmployeePersonalData_WebPortalCompleted.
        ''' </summary>
        Private EditEmployeePersonalData_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps OnGetManagerWebRequests_WebPortalOperationCompleted, whose event carries a DataSet
        ''' result.
        ''' </summary>
        Private GetManagerWebRequests_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Kept apart from the reject field, so an approval completion can never raise
        ''' ManagerRejectTheRequestCompleted.
        ''' </summary>
        Private ManagerApproveTheRequestOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The reject counterpart of the approve field. It is assigned by the ten-argument
        ''' ManagerRejectTheRequestAsync.
        ''' </summary>
        Private ManagerRejectTheRequestOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by GetEmployeeAttendanceLogs_WebPortalAsync with a userState and bound to its
        ''' completion routine.
        ''' </summary>
        Private GetEmployeeAttendanceLogs_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps OnGetEmployee_Available_VacationsOperationCompleted. It is set on the first
        ''' eight-argument async call.
        ''' </summary>
        Private GetEmployee_Available_VacationsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Bound to OnGetEmployeeVacations_GroupedSummaryOperationCompleted by the seven-argument
        ''' async overload.
        ''' </summary>
        Private GetEmployeeVacations_GroupedSummaryOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by GetEmployeeLoans_WebPortal_NewAsync with a userState. Its routine raises
        ''' GetEmployeeLoans_WebPortal_NewCompleted.
        ''' </summary>
        Private GetEmployeeLoans_WebPortal_NewOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps the completion routine for GetEmployeeDefaultArrivalDeparture, whose result is an
        ''' ArrivalAndDeparture object.
        ''' </summary>
        Private GetEmployeeDefaultArrivalDepartureOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by the five-argument GetEmployeeFamilies_WebPortalAsync.
        ''' </summary>
        Private GetEmployeeFamilies_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by the five-argument GetEmployeeBasicData_WebPortalAsync. It is bound to the
        ''' routine that raises GetEmployeeBasicData_WebPortalCompleted.
        ''' </summary>
        Private GetEmployeeBasicData_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps OnGetEmployeeJobDetails_WebPortalOperationCompleted. Like the manager requests,
        ''' this operation returns a DataSet.
        ''' </summary>
        Private GetEmployeeJobDetails_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Bound by the eleven-argument GetEmployeeShifts_WebPortalAsync to its completion routine.
        ''' </summary>
        Private GetEmployeeShifts_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by GetEmployeeOfficialPapers_WebPortalAsync with a userState. The paper files
        ''' themselves use the separate download field below.
        ''' </summary>
        Private GetEmployeeOfficialPapers_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps OnGetEmployeesData_WebPortalOperationCompleted. It is assigned by the
        ''' eight-argument async overload.
        ''' </summary>
        Private GetEmployeesData_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by DownloadOfficialPaper_WebPortalAsync with a userState. Its routine raises
        ''' DownloadOfficialPaper_WebPortalCompleted with a FileInfo result.
        ''' </summary>
        Private DownloadOfficialPaper_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Bound to OnGetMaxPermissionDurationMinutesOperationCompleted by the four-argument async
        ''' overload.
        ''' </summary>
        Private GetMaxPermissionDurationMinutesOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps the completion routine for the array form of the mobile tracking import.
        ''' </summary>
        Private ImportMobileTrackingDataOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Separate from the array import field, so the single-worker import raises only
        ''' ImportMobileTrackingData_WebPortalCompleted.
        ''' </summary>
        Private ImportMobileTrackingData_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by GetMobileTrackingDataTbl_WebPortalAsync with a userState.
        ''' </summary>
        Private GetMobileTrackingDataTbl_WebPortalOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps OnGet_Employees_NotExistingOperationCompleted, whose event carries a DataSet.
        ''' </summary>
        Private Get_Employees_NotExistingOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by the six-argument Get_Employees_NotificationsAsync.
        ''' </summary>
        Private Get_Employees_NotificationsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Bound by the twelve-argument Get_WorkersLogsAsync to the routine that raises
        ''' Get_WorkersLogsCompleted.
        ''' </summary>
        Private Get_WorkersLogsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by Get_Employee_WorkerLog_AttachmentAsync with a userState.
        ''' </summary>
        Private Get_Employee_WorkerLog_AttachmentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps the completion routine for deleting a time sheet project. That routine passes on
        ''' an EnumDeleteTS_Project result inside Results.
        ''' </summary>
        Private DeleteTimeSheet_ProjectOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by the nine-argument SaveTimeSheet_ProjectAsync. It is distinct from the work
        ''' type save field despite the identical signatures.
        ''' </summary>
        Private SaveTimeSheet_ProjectOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Bound to OnGet_TimeSheetProjects_DataTableOperationCompleted by the five-argument async
        ''' overload.
        ''' </summary>
        Private Get_TimeSheetProjects_DataTableOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The work type counterpart of the project delete field.
        ''' </summary>
        Private DeleteTimeSheet_WorkTypeOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by the nine-argument SaveTimeSheet_WorkTypeAsync.
        ''' </summary>
        Private SaveTimeSheet_WorkTypeOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps the completion routine that raises Get_TimeSheetWorkTypes_DataTableCompleted.
        ''' </summary>
        Private Get_TimeSheetWorkTypes_DataTableOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by the six-argument GetZallevexDiffClassAsync. It is not shared with the
        ''' server-selection variant.
        ''' </summary>
        Private GetZallevexDiffClassOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Bound by the seven-argument GetZallevexDiffClass_WithServerSelectionAsync to its own
        ''' routine.
        ''' </summary>
        Private GetZallevexDiffClass_WithServerSelectionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Wraps OnKnowEnumsOperationCompleted. That routine raises its event with
        ''' AsyncCompletedEventArgs rather than an operation-specific args type.
        ''' </summary>
        Private KnowEnumsOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned by the five-argument GetCompressedFileAsync.
        ''' </summary>
        Private GetCompressedFileOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Set by the six-argument SendInstantEmailAsync. It is the last of the per-operation
        ''' callbacks.
        ''' </summary>
        Private SendInstantEmailOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' True once the UseDefaultCredentials choice is settled, either by the property setter or
        ''' because the starting URL was not local. While it is False, moving Url away from a local
        ''' address switches default credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' The endpoint address comes from the application settings, so the server is chosen in the
        ''' config file rather than here. The Url assignment below goes through the shadowed setter
        ''' while the base URL is still Nothing. That first assignment therefore never clears
        ''' credentials.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs before any line below. The protocol's own defaults are
            ' therefore in place when the settings value is applied to Url.
            MyBase.New
            ' The setting is read once, here. Each new instance picks up the value current at
            ' construction, and changing the setting later does not move an instance that already
            ' exists.
            Me.Url = Global.MC_Shared.My.MySettings.Default.MC_Shared_MCServices_Service
            ' Tests the address just stored, read back through the shadowed getter. For example, a
            ' setting on localhost port 8080 takes this branch. One on localhost port 80 takes the
            ' Else branch, because 80 is below 1024.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Writing through the shadowed property reaches the base UseDefaultCredentials, so
                ' the protocol starts sending the credentials of the running process with each
                ' request to the local endpoint.
                Me.UseDefaultCredentials = true
                ' This line must follow the one above. Me.UseDefaultCredentials is the shadowed
                ' property, and its setter marks the choice as explicit, so the flag is reset here
                ' to record it as implicit. Swapping the two lines would keep it explicit, and
                ' later Url changes would go on sending default credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting URL settles the choice for the lifetime of this instance.
                ' Later Url changes never touch UseDefaultCredentials after this.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows hides the base property by name only and is not an override. Setting Url through
        ''' a variable typed as SoapHttpClientProtocol, or one of its bases, goes straight to the
        ''' base class and skips the credentials rule below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Only the setter adds behaviour. Reading returns whatever the base class holds,
                ' including a value written by code that reached the base property directly.
                Return MyBase.Url
            End Get
            Set
                ' The old URL is tested before the new one is stored, so this check must stay
                ' above the assignment. Default credentials are cleared only for a move from a
                ' local URL to a non-local one, and only while the choice is still implicit. A
                ' move from local to local keeps them. A later move back to a local URL never
                ' turns them on again. Because of AndAlso, the new value is parsed only when the
                ' first two tests pass.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly, so the explicit flag stays False.
                    ' Going through Me.UseDefaultCredentials here would mark the choice explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored even when no credential change was needed.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' The same Shadows caveat applies here. An assignment made through a base-typed variable
        ''' does not mark the choice explicit.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Returns the base flag. It therefore reflects changes made by the Url setter and
                ' by base-typed callers, not only those made through this property.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written before the flag. The flag is set even when the new
                ' value equals the old one, so re-assigning the current value still ends the
                ' automatic handling in the Url setter.
                MyBase.UseDefaultCredentials = value
                ' Any assignment counts as explicit, False included. From then on the Url setter
                ' leaves credentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Completed events. A handler gets the outcome only if it is attached before the call
        ''' finishes. Each completion routine checks for subscribers and drops the outcome, errors
        ''' included, when there are none. Events are raised through the synchronization context
        ''' captured when the ...Async call was made. Calls started on the Windows Forms UI thread
        ''' therefore raise their events on that thread, and handlers may touch controls directly.
        ''' </summary>
        Public Event GetEntitiesTBlCompleted As GetEntitiesTBlCompletedEventHandler

        ''' <summary>
        ''' Raised only from OnGetValidityOperationCompleted. Only the GetValidityAsync overloads
        ''' lead to it, and a blocking GetValidity call returns its Integer directly.
        ''' </summary>
        Public Event GetValidityCompleted As GetValidityCompletedEventHandler

        ''' <summary>
        ''' Fires after either UpdateVirginStatusAsync overload finishes. A handler attached after
        ''' the completion has run sees nothing for that call.
        ''' </summary>
        Public Event UpdateVirginStatusCompleted As UpdateVirginStatusCompletedEventHandler

        ''' <summary>
        ''' Raised by OnGetVirginStatusOperationCompleted. The status value travels inside the
        ''' Results array handed to the event args.
        ''' </summary>
        Public Event GetVirginStatusCompleted As GetVirginStatusCompletedEventHandler

        ''' <summary>
        ''' Fires when a GetActivationInfoAsync call ends. The MCActivationInfo built from the
        ''' response is carried in the args.
        ''' </summary>
        Public Event GetActivationInfoCompleted As GetActivationInfoCompletedEventHandler

        ''' <summary>
        ''' Raised for each finished Login_PayrollWorkersAsync call, including failed ones, whose
        ''' Error is set.
        ''' </summary>
        Public Event Login_PayrollWorkersCompleted As Login_PayrollWorkersCompletedEventHandler

        ''' <summary>
        ''' Fires after ChangePassword_PayrollWorkerAsync completes. The blocking
        ''' ChangePassword_PayrollWorker never raises it.
        ''' </summary>
        Public Event ChangePassword_PayrollWorkerCompleted As ChangePassword_PayrollWorkerCompletedEventHandler

        ''' <summary>
        ''' Raised by the vacation request completion routine. It is distinct from the event of the
        ''' WithExceptionStr variant.
        ''' </summary>
        Public Event AddMyRequest_VacationCompleted As AddMyRequest_VacationCompletedEventHandler

        ''' <summary>
        ''' Fires for the string-returning vacation request only.
        ''' </summary>
        Public Event AddMyRequest_Vacation_WithExceptionStrCompleted As AddMyRequest_Vacation_WithExceptionStrCompletedEventHandler

        ''' <summary>
        ''' Raised when an AddMyRequest_PermissionAsync call completes. The enum result rides in
        ''' Results.
        ''' </summary>
        Public Event AddMyRequest_PermissionCompleted As AddMyRequest_PermissionCompletedEventHandler

        ''' <summary>
        ''' Fires after AddMyRequest_MissionAsync finishes.
        ''' </summary>
        Public Event AddMyRequest_MissionCompleted As AddMyRequest_MissionCompletedEventHandler

        ''' <summary>
        ''' Raised with the request table in Results once GetEmployeeRequests_WebPortalAsync
        ''' completes.
        ''' </summary>
        Public Event GetEmployeeRequests_WebPortalCompleted As GetEmployeeRequests_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Fires when the service call CancelMyRequest_WebPortal ends. It is unrelated to the
        ''' Cancelled flag, which reports a client-side CancelAsync.
        ''' </summary>
        Public Event CancelMyRequest_WebPortalCompleted As CancelMyRequest_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Raised after GetAllPermissionInfoAsync completes, carrying the PermissionInfo result.
        ''' </summary>
        Public Event GetAllPermissionInfoCompleted As GetAllPermissionInfoCompletedEventHandler

        ''' <summary>
        ''' Fires when EditEmployeePersonalData_WebPortalAsync completes.
        ''' </summary>
        Public Event EditEmployeePersonalData_WebPortalCompleted As EditEmployeePersonalData_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Raised with a DataSet in Results for the manager request list.
        ''' </summary>
        Public Event GetManagerWebRequests_WebPortalCompleted As GetManagerWebRequests_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Fires only for approvals. Handlers for approve and reject must be attached separately.
        ''' </summary>
        Public Event ManagerApproveTheRequestCompleted As ManagerApproveTheRequestCompletedEventHandler

        ''' <summary>
        ''' Fires only for rejections.
        ''' </summary>
        Public Event ManagerRejectTheRequestCompleted As ManagerRejectTheRequestCompletedEventHandler

        ''' <summary>
        ''' Raised once the attendance log query started through its async overload completes.
        ''' </summary>
        Public Event GetEmployeeAttendanceLogs_WebPortalCompleted As GetEmployeeAttendanceLogs_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Fires after GetEmployee_Available_VacationsAsync completes.
        ''' </summary>
        Public Event GetEmployee_Available_VacationsCompleted As GetEmployee_Available_VacationsCompletedEventHandler

        ''' <summary>
        ''' Raised when the grouped vacation summary arrives.
        ''' </summary>
        Public Event GetEmployeeVacations_GroupedSummaryCompleted As GetEmployeeVacations_GroupedSummaryCompletedEventHandler

        ''' <summary>
        ''' Fires after GetEmployeeLoans_WebPortal_NewAsync completes.
        ''' </summary>
        Public Event GetEmployeeLoans_WebPortal_NewCompleted As GetEmployeeLoans_WebPortal_NewCompletedEventHandler

        ''' <summary>
        ''' Raised with an ArrivalAndDeparture result once the async call ends.
        ''' </summary>
        Public Event GetEmployeeDefaultArrivalDepartureCompleted As GetEmployeeDefaultArrivalDepartureCompletedEventHandler

        ''' <summary>
        ''' Fires when the family table query started asynchronously completes.
        ''' </summary>
        Public Event GetEmployeeFamilies_WebPortalCompleted As GetEmployeeFamilies_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Raised after GetEmployeeBasicData_WebPortalAsync completes.
        ''' </summary>
        Public Event GetEmployeeBasicData_WebPortalCompleted As GetEmployeeBasicData_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Fires with a DataSet result for job details.
        ''' </summary>
        Public Event GetEmployeeJobDetails_WebPortalCompleted As GetEmployeeJobDetails_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Raised when the shift table query completes.
        ''' </summary>
        Public Event GetEmployeeShifts_WebPortalCompleted As GetEmployeeShifts_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Fires after the official paper list arrives. Downloading a paper raises a different
        ''' event.
        ''' </summary>
        Public Event GetEmployeeOfficialPapers_WebPortalCompleted As GetEmployeeOfficialPapers_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Raised when GetEmployeesData_WebPortalAsync completes.
        ''' </summary>
        Public Event GetEmployeesData_WebPortalCompleted As GetEmployeesData_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Fires once a DownloadOfficialPaper_WebPortalAsync call ends, with its FileInfo result.
        ''' </summary>
        Public Event DownloadOfficialPaper_WebPortalCompleted As DownloadOfficialPaper_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Raised with the Integer result of GetMaxPermissionDurationMinutesAsync.
        ''' </summary>
        Public Event GetMaxPermissionDurationMinutesCompleted As GetMaxPermissionDurationMinutesCompletedEventHandler

        ''' <summary>
        ''' Fires for the array form of the tracking import.
        ''' </summary>
        Public Event ImportMobileTrackingDataCompleted As ImportMobileTrackingDataCompletedEventHandler

        ''' <summary>
        ''' Fires for the single-worker tracking import.
        ''' </summary>
        Public Event ImportMobileTrackingData_WebPortalCompleted As ImportMobileTrackingData_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Raised when the tracking data table query completes.
        ''' </summary>
        Public Event GetMobileTrackingDataTbl_WebPortalCompleted As GetMobileTrackingDataTbl_WebPortalCompletedEventHandler

        ''' <summary>
        ''' Fires with a DataSet result for Get_Employees_NotExistingAsync.
        ''' </summary>
        Public Event Get_Employees_NotExistingCompleted As Get_Employees_NotExistingCompletedEventHandler

        ''' <summary>
        ''' Raised after Get_Employees_NotificationsAsync completes.
        ''' </summary>
        Public Event Get_Employees_NotificationsCompleted As Get_Employees_NotificationsCompletedEventHandler

        ''' <summary>
        ''' Fires when the worker log query completes.
        ''' </summary>
        Public Event Get_WorkersLogsCompleted As Get_WorkersLogsCompletedEventHandler

        ''' <summary>
        ''' Raised once the log attachment table arrives.
        ''' </summary>
        Public Event Get_Employee_WorkerLog_AttachmentCompleted As Get_Employee_WorkerLog_AttachmentCompletedEventHandler

        ''' <summary>
        ''' Fires after DeleteTimeSheet_ProjectAsync completes.
        ''' </summary>
        Public Event DeleteTimeSheet_ProjectCompleted As DeleteTimeSheet_ProjectCompletedEventHandler

        ''' <summary>
        ''' Raised with the SaveResult of a project save.
        ''' </summary>
        Public Event SaveTimeSheet_ProjectCompleted As SaveTimeSheet_ProjectCompletedEventHandler

        ''' <summary>
        ''' Fires when the project list query completes.
        ''' </summary>
        Public Event Get_TimeSheetProjects_DataTableCompleted As Get_TimeSheetProjects_DataTableCompletedEventHandler

        ''' <summary>
        ''' Raised after DeleteTimeSheet_WorkTypeAsync completes.
        ''' </summary>
        Public Event DeleteTimeSheet_WorkTypeCompleted As DeleteTimeSheet_WorkTypeCompletedEventHandler

        ''' <summary>
        ''' Fires with the SaveResult of a work type save.
        ''' </summary>
        Public Event SaveTimeSheet_WorkTypeCompleted As SaveTimeSheet_WorkTypeCompletedEventHandler

        ''' <summary>
        ''' Raised when the work type list query completes.
        ''' </summary>
        Public Event Get_TimeSheetWorkTypes_DataTableCompleted As Get_TimeSheetWorkTypes_DataTableCompletedEventHandler

        ''' <summary>
        ''' Fires after GetZallevexDiffClassAsync completes.
        ''' </summary>
        Public Event GetZallevexDiffClassCompleted As GetZallevexDiffClassCompletedEventHandler

        ''' <summary>
        ''' Raised for the server-selection variant only.
        ''' </summary>
        Public Event GetZallevexDiffClass_WithServerSelectionCompleted As GetZallevexDiffClass_WithServerSelectionCompletedEventHandler

        ''' <summary>
        ''' Its handler type differs from the others in that the routine builds plain
        ''' AsyncCompletedEventArgs, since the operation has no result.
        ''' </summary>
        Public Event KnowEnumsCompleted As KnowEnumsCompletedEventHandler

        ''' <summary>
        ''' Fires with a FileInfo result once GetCompressedFileAsync completes.
        ''' </summary>
        Public Event GetCompressedFileCompleted As GetCompressedFileCompletedEventHandler

        ''' <summary>
        ''' Raised after SendInstantEmailAsync completes, with the Boolean result in Results.
        ''' </summary>
        Public Event SendInstantEmailCompleted As SendInstantEmailCompletedEventHandler

        ''' <summary>
        ''' Returns the rows of the table chosen by TableName, filtered by Parent on the service
        ''' side. With wrapped document style, each parameter name becomes the name of an XML
        ''' element in the request. Renaming a parameter here changes the wire format, and the
        ''' server no longer binds that value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEntitiesTBl", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEntitiesTBl(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal TableName As EnumTables, ByVal Parent As Integer) As System.Data.DataTable
            ' The first argument must equal this method's own name. The base class finds the SOAP
            ' metadata for the call by looking that name up on this class. Renaming the method
            ' without the string, or the reverse, fails at run time, not at compile time. The
            ' array is positional and must follow the parameter order of the signature.
            Dim results() As Object = Me.Invoke("GetEntitiesTBl", New Object() {SecStr, ServerIP, DBName, TableName, Parent})
            ' With one return value and no ByRef parameters, the results array holds a single
            ' element: the deserialized return value.
            Return CType(results(0),System.Data.DataTable)
        End Function

        ''' <summary>
        ''' This convenience overload passes Nothing as the state, so the Completed event cannot
        ''' tell this call apart from others of the same operation.
        ''' </summary>
        Public Overloads Sub GetEntitiesTBlAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal TableName As EnumTables, ByVal Parent As Integer)
            ' Forwards with Nothing as the state. The base class keys pending calls by state and
            ' maps Nothing to one shared key. A second call made this way while the first is still
            ' pending is therefore refused with an InvalidOperationException.
            Me.GetEntitiesTBlAsync(SecStr, ServerIP, DBName, TableName, Parent, Nothing)
        End Sub

        ''' <summary>
        ''' userState comes back unchanged in the Completed event args. It is the only way a caller
        ''' can match overlapping calls to their results, and it is also the key CancelAsync uses.
        ''' Give each overlapping call its own state object.
        ''' </summary>
        Public Overloads Sub GetEntitiesTBlAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal TableName As EnumTables, ByVal Parent As Integer, ByVal userState As Object)
            ' AddressOf Me binds the callback to this instance. The completion therefore raises
            ' its event on the same client object that started the call.
            If (Me.GetEntitiesTBlOperationCompleted Is Nothing) Then
                ' Created once and kept, so repeated async calls do not allocate a new delegate
                ' each time.
                Me.GetEntitiesTBlOperationCompleted = AddressOf Me.OnGetEntitiesTBlOperationCompleted
            End If
            ' Returns at once. The request runs in the background and the outcome arrives through
            ' the callback. The operation name is the same one the blocking method uses, so wire
            ' details come from that method's attributes, not from this overload's signature.
            Me.InvokeAsync("GetEntitiesTBl", New Object() {SecStr, ServerIP, DBName, TableName, Parent}, Me.GetEntitiesTBlOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs when the call finishes, on the captured context. The base class hands over an
        ''' InvokeCompletedEventArgs, which is why the cast below holds.
        ''' </summary>
        Private Sub OnGetEntitiesTBlOperationCompleted(ByVal arg As Object)
            ' GetEntitiesTBlCompletedEvent is the hidden backing field Visual Basic creates for
            ' the event. Nothing means no handler is attached, and the outcome is dropped.
            If (Not (Me.GetEntitiesTBlCompletedEvent) Is Nothing) Then
                ' Only this one cast is needed. The event args constructor below takes Results,
                ' Error, Cancelled and UserState as separate values rather than the base object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is passed on together with Error, Cancelled and
                ' UserState. This lets a handler check for a failure or a cancellation before
                ' reading the result.
                RaiseEvent GetEntitiesTBlCompleted(Me, New GetEntitiesTBlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes only SecStr and ClientId, with no ServerIP or DBName, unlike the database
        ''' operations further down. The Integer result is passed back as is and not interpreted
        ''' here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetValidity", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetValidity(ByVal SecStr As String, ByVal ClientId As Integer) As Integer
            ' Invoke blocks until the response arrives or the base Timeout elapses. A SOAP fault
            ' comes back as a SoapException and a transport failure as a WebException. Neither is
            ' caught in this class.
            Dim results() As Object = Me.Invoke("GetValidity", New Object() {SecStr, ClientId})
            Return CType(results(0),Integer)
        End Function

        ''' <summary>
        ''' Adds Nothing as the state, so a GetValidityCompleted handler sees UserState as Nothing
        ''' for calls made through this overload.
        ''' </summary>
        Public Overloads Sub GetValidityAsync(ByVal SecStr As String, ByVal ClientId As Integer)
            Me.GetValidityAsync(SecStr, ClientId, Nothing)
        End Sub

        Public Overloads Sub GetValidityAsync(ByVal SecStr As String, ByVal ClientId As Integer, ByVal userState As Object)
            If (Me.GetValidityOperationCompleted Is Nothing) Then
                ' Created here and not in the constructor, so a client that only ever makes
                ' blocking calls never allocates any of these delegates.
                Me.GetValidityOperationCompleted = AddressOf Me.OnGetValidityOperationCompleted
            End If
            ' The argument order matches GetValidity: SecStr first, then ClientId.
            Me.InvokeAsync("GetValidity", New Object() {SecStr, ClientId}, Me.GetValidityOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs once for each finished GetValidityAsync call, whether it succeeded, failed or was
        ''' cancelled. The three cases differ only in the values passed on.
        ''' </summary>
        Private Sub OnGetValidityOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetValidityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetValidityCompleted(Me, New GetValidityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Status is an enum. The XML serializer sends an enum as the text of its member name, not
        ''' as its number. Renaming or adding a member on one side only breaks the call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/UpdateVirginStatus", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateVirginStatus(ByVal SecStr As String, ByVal ClientId As Integer, ByVal Status As EnumVirginStatus, ByVal ServerMachineName As String) As Boolean
            ' ServerMachineName is a plain string and is sent unchanged. Nothing here checks it
            ' against the machine actually running.
            Dim results() As Object = Me.Invoke("UpdateVirginStatus", New Object() {SecStr, ClientId, Status, ServerMachineName})
            ' A False here is a value the service returned. A failed call never reaches this line,
            ' because Invoke throws first.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub UpdateVirginStatusAsync(ByVal SecStr As String, ByVal ClientId As Integer, ByVal Status As EnumVirginStatus, ByVal ServerMachineName As String)
            ' Keeps the order SecStr, ClientId, Status, ServerMachineName and appends Nothing as
            ' the state.
            Me.UpdateVirginStatusAsync(SecStr, ClientId, Status, ServerMachineName, Nothing)
        End Sub

        Public Overloads Sub UpdateVirginStatusAsync(ByVal SecStr As String, ByVal ClientId As Integer, ByVal Status As EnumVirginStatus, ByVal ServerMachineName As String, ByVal userState As Object)
            If (Me.UpdateVirginStatusOperationCompleted Is Nothing) Then
                Me.UpdateVirginStatusOperationCompleted = AddressOf Me.OnUpdateVirginStatusOperationCompleted
            End If
            ' Status is boxed into the array as its enum type. That lets the serializer look up
            ' its member name rather than write a bare number.
            Me.InvokeAsync("UpdateVirginStatus", New Object() {SecStr, ClientId, Status, ServerMachineName}, Me.UpdateVirginStatusOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Each operation has its own completion routine, so this one always builds
        ''' UpdateVirginStatusCompletedEventArgs and never another operation's type.
        ''' </summary>
        Private Sub OnUpdateVirginStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateVirginStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateVirginStatusCompleted(Me, New UpdateVirginStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The result is read back by member name. If the service returns a name that
        ''' EnumVirginStatus lacks, deserialization fails and the call throws instead of returning.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetVirginStatus", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVirginStatus(ByVal SecStr As String, ByVal ClientId As Integer) As EnumVirginStatus
            ' Only SecStr and ClientId go out. The status arrives in the response body, not
            ' through any parameter.
            Dim results() As Object = Me.Invoke("GetVirginStatus", New Object() {SecStr, ClientId})
            ' The cast unboxes an enum value that the serializer already produced. No member name
            ' lookup happens on this line.
            Return CType(results(0),EnumVirginStatus)
        End Function

        Public Overloads Sub GetVirginStatusAsync(ByVal SecStr As String, ByVal ClientId As Integer)
            ' Forwards both values unchanged, plus Nothing as the state.
            Me.GetVirginStatusAsync(SecStr, ClientId, Nothing)
        End Sub

        Public Overloads Sub GetVirginStatusAsync(ByVal SecStr As String, ByVal ClientId As Integer, ByVal userState As Object)
            If (Me.GetVirginStatusOperationCompleted Is Nothing) Then
                Me.GetVirginStatusOperationCompleted = AddressOf Me.OnGetVirginStatusOperationCompleted
            End If
            ' The array carries the same two values as the blocking call, so the request body is
            ' identical to the one GetVirginStatus sends.
            Me.InvokeAsync("GetVirginStatus", New Object() {SecStr, ClientId}, Me.GetVirginStatusOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetVirginStatusCompleted only when a handler is attached at the moment the
        ''' completion runs.
        ''' </summary>
        Private Sub OnGetVirginStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVirginStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVirginStatusCompleted(Me, New GetVirginStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Serial is the only key sent with SecStr. The returned MCActivationInfo is built by the
        ''' XML serializer from the response body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetActivationInfo", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetActivationInfo(ByVal SecStr As String, ByVal Serial As Integer) As MCActivationInfo
            ' Serial travels as an Integer element. The service side decides what it identifies.
            Dim results() As Object = Me.Invoke("GetActivationInfo", New Object() {SecStr, Serial})
            ' If the response has no activation element, results(0) is Nothing and this returns
            ' Nothing, since CType passes Nothing through to a class type. Callers should test for
            ' it before use.
            Return CType(results(0),MCActivationInfo)
        End Function

        Public Overloads Sub GetActivationInfoAsync(ByVal SecStr As String, ByVal Serial As Integer)
            ' Forwards with Nothing as the state. Overlapping activation lookups need the other
            ' overload with distinct state objects.
            Me.GetActivationInfoAsync(SecStr, Serial, Nothing)
        End Sub

        Public Overloads Sub GetActivationInfoAsync(ByVal SecStr As String, ByVal Serial As Integer, ByVal userState As Object)
            If (Me.GetActivationInfoOperationCompleted Is Nothing) Then
                Me.GetActivationInfoOperationCompleted = AddressOf Me.OnGetActivationInfoOperationCompleted
            End If
            ' Same two values as GetActivationInfo, sent in the background. The method returns
            ' before any response is read.
            Me.InvokeAsync("GetActivationInfo", New Object() {SecStr, Serial}, Me.GetActivationInfoOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Receives the finished call on the captured context and hands it on as
        ''' GetActivationInfoCompleted.
        ''' </summary>
        Private Sub OnGetActivationInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetActivationInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetActivationInfoCompleted(Me, New GetActivationInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Email and Password are passed to the service unchanged, with no processing in this
        ''' class. ServerIP and DBName come before them, in the same leading position as in the
        ''' other database operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/Login_PayrollWorkers", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login_PayrollWorkers(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Email As String, ByVal Password As String) As LoginInfo_PRWorkers
            ' Email and Password are both strings and sit next to each other. Swapping them here
            ' or at a call site still compiles but sends each value under the wrong element name.
            Dim results() As Object = Me.Invoke("Login_PayrollWorkers", New Object() {SecStr, ServerIP, DBName, Email, Password})
            ' When the response carries no login element, this returns Nothing. A caller reading
            ' fields of the result without a check would then throw NullReferenceException.
            Return CType(results(0),LoginInfo_PRWorkers)
        End Function

        Public Overloads Sub Login_PayrollWorkersAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Email As String, ByVal Password As String)
            ' Forwards the five login values and Nothing. The login outcome reaches the caller
            ' only through Login_PayrollWorkersCompleted.
            Me.Login_PayrollWorkersAsync(SecStr, ServerIP, DBName, Email, Password, Nothing)
        End Sub

        Public Overloads Sub Login_PayrollWorkersAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Email As String, ByVal Password As String, ByVal userState As Object)
            If (Me.Login_PayrollWorkersOperationCompleted Is Nothing) Then
                Me.Login_PayrollWorkersOperationCompleted = AddressOf Me.OnLogin_PayrollWorkersOperationCompleted
            End If
            ' The password goes into the request array exactly as the caller supplied it. The wire
            ' protection depends only on the scheme of Url.
            Me.InvokeAsync("Login_PayrollWorkers", New Object() {SecStr, ServerIP, DBName, Email, Password}, Me.Login_PayrollWorkersOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs for each finished async login. A failed login call arrives here with Error set
        ''' instead of a usable result.
        ''' </summary>
        Private Sub OnLogin_PayrollWorkersOperationCompleted(ByVal arg As Object)
            If (Not (Me.Login_PayrollWorkersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Login_PayrollWorkersCompleted(Me, New Login_PayrollWorkersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The worker is identified by the Integer Serial here, not by the Email used at login.
        ''' Callers need the serial that the login result supplies.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/ChangePassword_PayrollWorker", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ChangePassword_PayrollWorker(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal Password As String) As Boolean
            ' Five values with Serial fourth and Password fifth. Serial is an Integer and Password
            ' a String, so swapping them does not compile.
            Dim results() As Object = Me.Invoke("ChangePassword_PayrollWorker", New Object() {SecStr, ServerIP, DBName, Serial, Password})
            ' True or False comes straight from the service response. Faults throw from Invoke
            ' before this line.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub ChangePassword_PayrollWorkerAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal Password As String)
            ' Forwards with Nothing as the state. Two overlapping password changes through this
            ' overload are refused by the base class.
            Me.ChangePassword_PayrollWorkerAsync(SecStr, ServerIP, DBName, Serial, Password, Nothing)
        End Sub

        Public Overloads Sub ChangePassword_PayrollWorkerAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal Password As String, ByVal userState As Object)
            If (Me.ChangePassword_PayrollWorkerOperationCompleted Is Nothing) Then
                Me.ChangePassword_PayrollWorkerOperationCompleted = AddressOf Me.OnChangePassword_PayrollWorkerOperationCompleted
            End If
            ' Sends the same five values as the blocking method. The new password leaves the
            ' process when the background request is written.
            Me.InvokeAsync("ChangePassword_PayrollWorker", New Object() {SecStr, ServerIP, DBName, Serial, Password}, Me.ChangePassword_PayrollWorkerOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises ChangePassword_PayrollWorkerCompleted. The Boolean stays inside Results for the
        ''' args to expose.
        ''' </summary>
        Private Sub OnChangePassword_PayrollWorkerOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChangePassword_PayrollWorkerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ChangePassword_PayrollWorkerCompleted(Me, New ChangePassword_PayrollWorkerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The start and end dates travel as separate day, month and year integers. No check is
        ''' made here: for example, a day of 31 with a month of 2 is sent as it is. The XmlElement
        ''' attribute marks Attachment as base64Binary, so the bytes grow by about a third on the
        ''' wire: every 3 bytes become 4 characters, and a 300 KB file adds about 400 KB to the
        ''' request body.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/AddMyRequest_Vacation", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddMyRequest_Vacation(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal Vacation As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer, ByVal IsHalfDay As Boolean, ByVal Remarks As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Attachment() As Byte) As Boolean
            ' Fourteen values in signature order. FromDay, FromMonth and FromYear and their To
            ' counterparts are all Integers, so a misplaced one still compiles.
            Dim results() As Object = Me.Invoke("AddMyRequest_Vacation", New Object() {SecStr, ServerIP, DBName, Worker, Vacation, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear, IsHalfDay, Remarks, Attachment})
            ' True or False is the service's answer. An oversized attachment that the server
            ' rejects surfaces as an exception from Invoke, not as False here.
            Return CType(results(0),Boolean)
        End Function

        ''' <summary>
        ''' This overload carries no XmlElement attribute on Attachment. The base64 encoding still
        ''' applies, because InvokeAsync reads the metadata of the blocking AddMyRequest_Vacation
        ''' method.
        ''' </summary>
        Public Overloads Sub AddMyRequest_VacationAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal Vacation As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer, ByVal IsHalfDay As Boolean, ByVal Remarks As String, ByVal Attachment() As Byte)
            ' Forwards all fourteen request values and Nothing. The Attachment array is passed by
            ' reference, so changing its bytes before the send happens can alter what goes out.
            Me.AddMyRequest_VacationAsync(SecStr, ServerIP, DBName, Worker, Vacation, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear, IsHalfDay, Remarks, Attachment, Nothing)
        End Sub

        ''' <summary>
        ''' The byte array is read when the background request is serialized, not at this call. The
        ''' caller should not reuse the buffer until AddMyRequest_VacationCompleted fires.
        ''' </summary>
        Public Overloads Sub AddMyRequest_VacationAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal Vacation As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer, ByVal IsHalfDay As Boolean, ByVal Remarks As String, ByVal Attachment() As Byte, ByVal userState As Object)
            If (Me.AddMyRequest_VacationOperationCompleted Is Nothing) Then
                Me.AddMyRequest_VacationOperationCompleted = AddressOf Me.OnAddMyRequest_VacationOperationCompleted
            End If
            ' The array order here must stay identical to the blocking method's. The base class
            ' maps positions onto that method's parameters.
            Me.InvokeAsync("AddMyRequest_Vacation", New Object() {SecStr, ServerIP, DBName, Worker, Vacation, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear, IsHalfDay, Remarks, Attachment}, Me.AddMyRequest_VacationOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises AddMyRequest_VacationCompleted for the attachment-carrying form only.
        ''' </summary>
        Private Sub OnAddMyRequest_VacationOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddMyRequest_VacationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddMyRequest_VacationCompleted(Me, New AddMyRequest_VacationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes the same fields as AddMyRequest_Vacation but has no Attachment, so no file can be
        ''' sent this way. It returns a String instead of a Boolean. That text is returned as the
        ''' service sent it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/AddMyRequest_Vacation_WithExceptionStr", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddMyRequest_Vacation_WithExceptionStr(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal Vacation As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer, ByVal IsHalfDay As Boolean, ByVal Remarks As String) As String
            ' Thirteen values, in the order of the fields shared with AddMyRequest_Vacation.
            Dim results() As Object = Me.Invoke("AddMyRequest_Vacation_WithExceptionStr", New Object() {SecStr, ServerIP, DBName, Worker, Vacation, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear, IsHalfDay, Remarks})
            ' Returns the service's text as is. An absent string element yields Nothing rather
            ' than an empty string.
            Return CType(results(0),String)
        End Function

        Public Overloads Sub AddMyRequest_Vacation_WithExceptionStrAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal Vacation As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer, ByVal IsHalfDay As Boolean, ByVal Remarks As String)
            ' Forwards the thirteen values and Nothing. There is no Attachment to pass, unlike the
            ' plain vacation overload.
            Me.AddMyRequest_Vacation_WithExceptionStrAsync(SecStr, ServerIP, DBName, Worker, Vacation, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear, IsHalfDay, Remarks, Nothing)
        End Sub

        ''' <summary>
        ''' Same thirteen parameters as the blocking variant, plus userState in last place.
        ''' </summary>
        Public Overloads Sub AddMyRequest_Vacation_WithExceptionStrAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal Vacation As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer, ByVal IsHalfDay As Boolean, ByVal Remarks As String, ByVal userState As Object)
            If (Me.AddMyRequest_Vacation_WithExceptionStrOperationCompleted Is Nothing) Then
                Me.AddMyRequest_Vacation_WithExceptionStrOperationCompleted = AddressOf Me.OnAddMyRequest_Vacation_WithExceptionStrOperationCompleted
            End If
            ' Uses the WithExceptionStr operation name. The shared parameters alone would also fit
            ' the plain vacation call, so the name string is what tells them apart.
            Me.InvokeAsync("AddMyRequest_Vacation_WithExceptionStr", New Object() {SecStr, ServerIP, DBName, Worker, Vacation, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear, IsHalfDay, Remarks}, Me.AddMyRequest_Vacation_WithExceptionStrOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Hands the finished call to AddMyRequest_Vacation_WithExceptionStrCompleted handlers.
        ''' </summary>
        Private Sub OnAddMyRequest_Vacation_WithExceptionStrOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddMyRequest_Vacation_WithExceptionStrCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddMyRequest_Vacation_WithExceptionStrCompleted(Me, New AddMyRequest_Vacation_WithExceptionStrCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' A permission covers one day, given as Day, Month and Year, with FromTime and ToTime as
        ''' Integers. The result is an enum, so a result member added on the service alone makes
        ''' deserialization throw here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/AddMyRequest_Permission", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddMyRequest_Permission(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal PermType As EnumPermTypes, ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer, ByVal FromTime As Integer, ByVal ToTime As Integer, ByVal Remarks As String) As EnumAddPermissionResult
            ' Day, Month, Year, FromTime and ToTime are five Integers in a row, so their order can
            ' only be checked against the signature.
            Dim results() As Object = Me.Invoke("AddMyRequest_Permission", New Object() {SecStr, ServerIP, DBName, Worker, PermType, Day, Month, Year, FromTime, ToTime, Remarks})
            ' The cast unboxes the enum that the serializer built from the member name in the
            ' response.
            Return CType(results(0),EnumAddPermissionResult)
        End Function

        Public Overloads Sub AddMyRequest_PermissionAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal PermType As EnumPermTypes, ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer, ByVal FromTime As Integer, ByVal ToTime As Integer, ByVal Remarks As String)
            ' Forwards the eleven permission values and Nothing as the state.
            Me.AddMyRequest_PermissionAsync(SecStr, ServerIP, DBName, Worker, PermType, Day, Month, Year, FromTime, ToTime, Remarks, Nothing)
        End Sub

        ''' <summary>
        ''' PermType is an enum and sits before the date values. It is the only non-Integer between
        ''' Worker and Remarks.
        ''' </summary>
        Public Overloads Sub AddMyRequest_PermissionAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal PermType As EnumPermTypes, ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer, ByVal FromTime As Integer, ByVal ToTime As Integer, ByVal Remarks As String, ByVal userState As Object)
            If (Me.AddMyRequest_PermissionOperationCompleted Is Nothing) Then
                Me.AddMyRequest_PermissionOperationCompleted = AddressOf Me.OnAddMyRequest_PermissionOperationCompleted
            End If
            ' Same eleven-value order as AddMyRequest_Permission. Positions six to ten are the
            ' five Integers that no type check separates.
            Me.InvokeAsync("AddMyRequest_Permission", New Object() {SecStr, ServerIP, DBName, Worker, PermType, Day, Month, Year, FromTime, ToTime, Remarks}, Me.AddMyRequest_PermissionOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises AddMyRequest_PermissionCompleted, with the enum result inside Results.
        ''' </summary>
        Private Sub OnAddMyRequest_PermissionOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddMyRequest_PermissionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddMyRequest_PermissionCompleted(Me, New AddMyRequest_PermissionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' FullDay is the last parameter, after Remarks, even though it belongs with the time
        ''' fields. The array below must keep it last.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/AddMyRequest_Mission", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddMyRequest_Mission(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer, ByVal FromTime As Integer, ByVal ToTime As Integer, ByVal IsNextDay As Boolean, ByVal Remarks As String, ByVal FullDay As Boolean) As Boolean
            ' IsNextDay and FullDay are both Booleans, in positions ten and twelve. Exchanging
            ' them still compiles.
            Dim results() As Object = Me.Invoke("AddMyRequest_Mission", New Object() {SecStr, ServerIP, DBName, Worker, Day, Month, Year, FromTime, ToTime, IsNextDay, Remarks, FullDay})
            ' True or False is what the service answered. The mission flags are not inspected on
            ' the client.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub AddMyRequest_MissionAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer, ByVal FromTime As Integer, ByVal ToTime As Integer, ByVal IsNextDay As Boolean, ByVal Remarks As String, ByVal FullDay As Boolean)
            ' Forwards the twelve mission values and Nothing, keeping FullDay last.
            Me.AddMyRequest_MissionAsync(SecStr, ServerIP, DBName, Worker, Day, Month, Year, FromTime, ToTime, IsNextDay, Remarks, FullDay, Nothing)
        End Sub

        ''' <summary>
        ''' userState follows FullDay, so the request values stay in the same positions as in the
        ''' blocking method.
        ''' </summary>
        Public Overloads Sub AddMyRequest_MissionAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer, ByVal FromTime As Integer, ByVal ToTime As Integer, ByVal IsNextDay As Boolean, ByVal Remarks As String, ByVal FullDay As Boolean, ByVal userState As Object)
            If (Me.AddMyRequest_MissionOperationCompleted Is Nothing) Then
                Me.AddMyRequest_MissionOperationCompleted = AddressOf Me.OnAddMyRequest_MissionOperationCompleted
            End If
            ' The twelve-value array mirrors AddMyRequest_Mission. IsNextDay and FullDay keep
            ' positions ten and twelve.
            Me.InvokeAsync("AddMyRequest_Mission", New Object() {SecStr, ServerIP, DBName, Worker, Day, Month, Year, FromTime, ToTime, IsNextDay, Remarks, FullDay}, Me.AddMyRequest_MissionOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises AddMyRequest_MissionCompleted when a handler is attached.
        ''' </summary>
        Private Sub OnAddMyRequest_MissionOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddMyRequest_MissionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddMyRequest_MissionCompleted(Me, New AddMyRequest_MissionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Unlike the vacation request, FromDate and ToDate are single Integers here, not day,
        ''' month and year triplets. The two forms are not converted into each other anywhere in
        ''' this class. RequestType is EnumWebRequestsTypes, a different type from the
        ''' WebRequestsTypes that KnowEnums takes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeRequests_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeRequests_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal RequestType As EnumWebRequestsTypes) As System.Data.DataTable
            ' The table comes back from the service unchanged. Its columns are whatever the
            ' service sent.
            Dim results() As Object = Me.Invoke("GetEmployeeRequests_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker, FromDate, ToDate, RequestType})
            ' A missing table element returns Nothing rather than an empty DataTable. Callers
            ' enumerating rows should check for it.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployeeRequests_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal RequestType As EnumWebRequestsTypes)
            ' Forwards the seven values and Nothing as the state.
            Me.GetEmployeeRequests_WebPortalAsync(SecStr, ServerIP, DBName, Worker, FromDate, ToDate, RequestType, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeRequests_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal RequestType As EnumWebRequestsTypes, ByVal userState As Object)
            If (Me.GetEmployeeRequests_WebPortalOperationCompleted Is Nothing) Then
                Me.GetEmployeeRequests_WebPortalOperationCompleted = AddressOf Me.OnGetEmployeeRequests_WebPortalOperationCompleted
            End If
            ' RequestType is boxed as EnumWebRequestsTypes, so its member name, not its number,
            ' goes into the request.
            Me.InvokeAsync("GetEmployeeRequests_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker, FromDate, ToDate, RequestType}, Me.GetEmployeeRequests_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeRequests_WebPortalCompleted on the captured context.
        ''' </summary>
        Private Sub OnGetEmployeeRequests_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeRequests_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeRequests_WebPortalCompleted(Me, New GetEmployeeRequests_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Request comes before Worker. Both are Integers, so swapping them at a call site compiles
        ''' and sends a request serial as the worker.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/CancelMyRequest_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelMyRequest_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Request As Integer, ByVal Worker As Integer) As Boolean
            ' The array follows the same Request-then-Worker order as the signature.
            Dim results() As Object = Me.Invoke("CancelMyRequest_WebPortal", New Object() {SecStr, ServerIP, DBName, Request, Worker})
            ' True or False is the service's answer to the cancellation request.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub CancelMyRequest_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Request As Integer, ByVal Worker As Integer)
            ' Forwards Request and Worker in the same order and appends Nothing.
            Me.CancelMyRequest_WebPortalAsync(SecStr, ServerIP, DBName, Request, Worker, Nothing)
        End Sub

        Public Overloads Sub CancelMyRequest_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Request As Integer, ByVal Worker As Integer, ByVal userState As Object)
            If (Me.CancelMyRequest_WebPortalOperationCompleted Is Nothing) Then
                Me.CancelMyRequest_WebPortalOperationCompleted = AddressOf Me.OnCancelMyRequest_WebPortalOperationCompleted
            End If
            ' The array keeps Request fourth and Worker fifth, as in the blocking method.
            Me.InvokeAsync("CancelMyRequest_WebPortal", New Object() {SecStr, ServerIP, DBName, Request, Worker}, Me.CancelMyRequest_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises CancelMyRequest_WebPortalCompleted. Its Cancelled flag reports only a client-side
        ''' abort, never the outcome of this request.
        ''' </summary>
        Private Sub OnCancelMyRequest_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelMyRequest_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelMyRequest_WebPortalCompleted(Me, New CancelMyRequest_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This method names the person Employee, where most others say Worker. The element name on
        ''' the wire follows the parameter name, so the two spellings are not interchangeable.
        ''' MoveDate is a single Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetAllPermissionInfo", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllPermissionInfo(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Employee As Integer, ByVal MoveDate As Integer) As PermissionInfo
            ' The fourth value is sent under the element name Employee, as the signature names it.
            Dim results() As Object = Me.Invoke("GetAllPermissionInfo", New Object() {SecStr, ServerIP, DBName, Employee, MoveDate})
            ' Returns Nothing if the response carries no PermissionInfo element.
            Return CType(results(0),PermissionInfo)
        End Function

        Public Overloads Sub GetAllPermissionInfoAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Employee As Integer, ByVal MoveDate As Integer)
            ' Forwards Employee and MoveDate and appends Nothing.
            Me.GetAllPermissionInfoAsync(SecStr, ServerIP, DBName, Employee, MoveDate, Nothing)
        End Sub

        Public Overloads Sub GetAllPermissionInfoAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Employee As Integer, ByVal MoveDate As Integer, ByVal userState As Object)
            If (Me.GetAllPermissionInfoOperationCompleted Is Nothing) Then
                Me.GetAllPermissionInfoOperationCompleted = AddressOf Me.OnGetAllPermissionInfoOperationCompleted
            End If
            ' Same five values as GetAllPermissionInfo, sent in the background.
            Me.InvokeAsync("GetAllPermissionInfo", New Object() {SecStr, ServerIP, DBName, Employee, MoveDate}, Me.GetAllPermissionInfoOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetAllPermissionInfoCompleted with the PermissionInfo result in Results.
        ''' </summary>
        Private Sub OnGetAllPermissionInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllPermissionInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllPermissionInfoCompleted(Me, New GetAllPermissionInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Fifteen values. Name, BirthPlace, IDNo, IDFrom, HomePhone, Mobile and Address are all
        ''' Strings, so an exchanged pair compiles and is written to the wrong field. IDType keeps
        ''' the enum's own spelling, EnumEmpoyee_IDType. It is sent by member name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/EditEmployeePersonalData_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EditEmployeePersonalData_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Employee As Integer, ByVal Name As String, ByVal BirthDate As Integer, ByVal BirthPlace As String, ByVal IDNo As String, ByVal IDType As EnumEmpoyee_IDType, ByVal IDFrom As String, ByVal City As Integer, ByVal Area As Integer, ByVal HomePhone As String, ByVal Mobile As String, ByVal Address As String) As Boolean
            ' The array order must match the signature exactly. The compiler cannot catch string
            ' fields that trade places.
            Dim results() As Object = Me.Invoke("EditEmployeePersonalData_WebPortal", New Object() {SecStr, ServerIP, DBName, Employee, Name, BirthDate, BirthPlace, IDNo, IDType, IDFrom, City, Area, HomePhone, Mobile, Address})
            ' True or False comes from the service. The client validates none of the fields before
            ' sending.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub EditEmployeePersonalData_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Employee As Integer, ByVal Name As String, ByVal BirthDate As Integer, ByVal BirthPlace As String, ByVal IDNo As String, ByVal IDType As EnumEmpoyee_IDType, ByVal IDFrom As String, ByVal City As Integer, ByVal Area As Integer, ByVal HomePhone As String, ByVal Mobile As String, ByVal Address As String)
            ' Forwards all fifteen values unchanged, plus Nothing as the state.
            Me.EditEmployeePersonalData_WebPortalAsync(SecStr, ServerIP, DBName, Employee, Name, BirthDate, BirthPlace, IDNo, IDType, IDFrom, City, Area, HomePhone, Mobile, Address, Nothing)
        End Sub

        ''' <summary>
        ''' The sixteenth parameter is userState. The fifteen before it follow the blocking
        ''' signature one for one.
        ''' </summary>
        Public Overloads Sub EditEmployeePersonalData_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Employee As Integer, ByVal Name As String, ByVal BirthDate As Integer, ByVal BirthPlace As String, ByVal IDNo As String, ByVal IDType As EnumEmpoyee_IDType, ByVal IDFrom As String, ByVal City As Integer, ByVal Area As Integer, ByVal HomePhone As String, ByVal Mobile As String, ByVal Address As String, ByVal userState As Object)
            If (Me.EditEmployeePersonalData_WebPortalOperationCompleted Is Nothing) Then
                Me.EditEmployeePersonalData_WebPortalOperationCompleted = AddressOf Me.OnEditEmployeePersonalData_WebPortalOperationCompleted
            End If
            ' Uses the same fifteen-value array as the blocking method. BirthDate, City and Area
            ' are the Integers among the strings.
            Me.InvokeAsync("EditEmployeePersonalData_WebPortal", New Object() {SecStr, ServerIP, DBName, Employee, Name, BirthDate, BirthPlace, IDNo, IDType, IDFrom, City, Area, HomePhone, Mobile, Address}, Me.EditEmployeePersonalData_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises EditEmployeePersonalData_WebPortalCompleted for each finished async edit.
        ''' </summary>
        Private Sub OnEditEmployeePersonalData_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.EditEmployeePersonalData_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EditEmployeePersonalData_WebPortalCompleted(Me, New EditEmployeePersonalData_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns a DataSet, which can hold several tables, rather than the single DataTable most
        ''' other reads return.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetManagerWebRequests_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetManagerWebRequests_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Manager As Integer) As Global.System.Data.DataSet
            ' Manager is the only filter after the common leading values.
            Dim results() As Object = Me.Invoke("GetManagerWebRequests_WebPortal", New Object() {SecStr, ServerIP, DBName, Manager})
            ' Global. anchors the name at the root namespace, so no project type or namespace
            ' called System can capture it. The cast returns Nothing when the response has no
            ' DataSet.
            Return CType(results(0),Global.System.Data.DataSet)
        End Function

        Public Overloads Sub GetManagerWebRequests_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Manager As Integer)
            ' Forwards Manager and Nothing as the state.
            Me.GetManagerWebRequests_WebPortalAsync(SecStr, ServerIP, DBName, Manager, Nothing)
        End Sub

        Public Overloads Sub GetManagerWebRequests_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Manager As Integer, ByVal userState As Object)
            If (Me.GetManagerWebRequests_WebPortalOperationCompleted Is Nothing) Then
                Me.GetManagerWebRequests_WebPortalOperationCompleted = AddressOf Me.OnGetManagerWebRequests_WebPortalOperationCompleted
            End If
            ' Sends the four values in the background. The DataSet arrives only through
            ' GetManagerWebRequests_WebPortalCompleted.
            Me.InvokeAsync("GetManagerWebRequests_WebPortal", New Object() {SecStr, ServerIP, DBName, Manager}, Me.GetManagerWebRequests_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises the manager requests event with the DataSet inside Results.
        ''' </summary>
        Private Sub OnGetManagerWebRequests_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetManagerWebRequests_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetManagerWebRequests_WebPortalCompleted(Me, New GetManagerWebRequests_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Approve and reject share exactly the same signature, and only the operation name tells
        ''' them apart. A wrong name string here would record the opposite decision without any
        ''' error. Manager, RequestSerial, Worker, ApprovalSequence and StageSerial are five
        ''' Integers in a row.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/ManagerApproveTheRequest", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ManagerApproveTheRequest(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Manager As Integer, ByVal RequestSerial As Integer, ByVal Worker As Integer, ByVal ApprovalSequence As Integer, ByVal StageSerial As Integer, ByVal Remarks As String) As Boolean
            ' Keep this order in step with the signature. Every value in the middle is an Integer,
            ' so no type check guards it.
            Dim results() As Object = Me.Invoke("ManagerApproveTheRequest", New Object() {SecStr, ServerIP, DBName, Manager, RequestSerial, Worker, ApprovalSequence, StageSerial, Remarks})
            ' True or False is the service's answer to the approval.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub ManagerApproveTheRequestAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Manager As Integer, ByVal RequestSerial As Integer, ByVal Worker As Integer, ByVal ApprovalSequence As Integer, ByVal StageSerial As Integer, ByVal Remarks As String)
            ' Forwards the nine approval values and Nothing as the state.
            Me.ManagerApproveTheRequestAsync(SecStr, ServerIP, DBName, Manager, RequestSerial, Worker, ApprovalSequence, StageSerial, Remarks, Nothing)
        End Sub

        Public Overloads Sub ManagerApproveTheRequestAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Manager As Integer, ByVal RequestSerial As Integer, ByVal Worker As Integer, ByVal ApprovalSequence As Integer, ByVal StageSerial As Integer, ByVal Remarks As String, ByVal userState As Object)
            If (Me.ManagerApproveTheRequestOperationCompleted Is Nothing) Then
                Me.ManagerApproveTheRequestOperationCompleted = AddressOf Me.OnManagerApproveTheRequestOperationCompleted
            End If
            ' The operation name ManagerApproveTheRequest is the only thing that separates this
            ' array from the reject call's array.
            Me.InvokeAsync("ManagerApproveTheRequest", New Object() {SecStr, ServerIP, DBName, Manager, RequestSerial, Worker, ApprovalSequence, StageSerial, Remarks}, Me.ManagerApproveTheRequestOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises ManagerApproveTheRequestCompleted, never the reject event.
        ''' </summary>
        Private Sub OnManagerApproveTheRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.ManagerApproveTheRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ManagerApproveTheRequestCompleted(Me, New ManagerApproveTheRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This is the mirror of ManagerApproveTheRequest, with identical parameters. Only the name
        ''' string selects rejection.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/ManagerRejectTheRequest", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ManagerRejectTheRequest(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Manager As Integer, ByVal RequestSerial As Integer, ByVal Worker As Integer, ByVal ApprovalSequence As Integer, ByVal StageSerial As Integer, ByVal Remarks As String) As Boolean
            ' Uses the same array order as the approve call.
            Dim results() As Object = Me.Invoke("ManagerRejectTheRequest", New Object() {SecStr, ServerIP, DBName, Manager, RequestSerial, Worker, ApprovalSequence, StageSerial, Remarks})
            ' True or False is the service's answer to the rejection.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub ManagerRejectTheRequestAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Manager As Integer, ByVal RequestSerial As Integer, ByVal Worker As Integer, ByVal ApprovalSequence As Integer, ByVal StageSerial As Integer, ByVal Remarks As String)
            ' Forwards the nine rejection values and Nothing.
            Me.ManagerRejectTheRequestAsync(SecStr, ServerIP, DBName, Manager, RequestSerial, Worker, ApprovalSequence, StageSerial, Remarks, Nothing)
        End Sub

        Public Overloads Sub ManagerRejectTheRequestAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Manager As Integer, ByVal RequestSerial As Integer, ByVal Worker As Integer, ByVal ApprovalSequence As Integer, ByVal StageSerial As Integer, ByVal Remarks As String, ByVal userState As Object)
            If (Me.ManagerRejectTheRequestOperationCompleted Is Nothing) Then
                Me.ManagerRejectTheRequestOperationCompleted = AddressOf Me.OnManagerRejectTheRequestOperationCompleted
            End If
            ' Identical values to the approve call. Only the ManagerRejectTheRequest name differs.
            Me.InvokeAsync("ManagerRejectTheRequest", New Object() {SecStr, ServerIP, DBName, Manager, RequestSerial, Worker, ApprovalSequence, StageSerial, Remarks}, Me.ManagerRejectTheRequestOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises ManagerRejectTheRequestCompleted for each finished async rejection.
        ''' </summary>
        Private Sub OnManagerRejectTheRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.ManagerRejectTheRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ManagerRejectTheRequestCompleted(Me, New ManagerRejectTheRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Dates go as day, month and year triplets, like the vacation request, not as the single
        ''' Integers used by the request list.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeAttendanceLogs_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeAttendanceLogs_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer) As System.Data.DataTable
            ' Ten values. The two date triplets are sent exactly as passed.
            Dim results() As Object = Me.Invoke("GetEmployeeAttendanceLogs_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear})
            ' Returns Nothing if the response carries no table.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployeeAttendanceLogs_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer)
            ' Forwards both date triplets unchanged and appends Nothing.
            Me.GetEmployeeAttendanceLogs_WebPortalAsync(SecStr, ServerIP, DBName, Worker, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeAttendanceLogs_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer, ByVal userState As Object)
            If (Me.GetEmployeeAttendanceLogs_WebPortalOperationCompleted Is Nothing) Then
                Me.GetEmployeeAttendanceLogs_WebPortalOperationCompleted = AddressOf Me.OnGetEmployeeAttendanceLogs_WebPortalOperationCompleted
            End If
            ' Ten values, with Worker fourth and the From triplet before the To triplet.
            Me.InvokeAsync("GetEmployeeAttendanceLogs_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear}, Me.GetEmployeeAttendanceLogs_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeAttendanceLogs_WebPortalCompleted with the table in Results.
        ''' </summary>
        Private Sub OnGetEmployeeAttendanceLogs_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeAttendanceLogs_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeAttendanceLogs_WebPortalCompleted(Me, New GetEmployeeAttendanceLogs_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' FromDate and ToDate are single Integers. IsHalfDayVacation is sent as a Boolean element
        ''' and is not checked against the dates here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployee_Available_Vacations", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployee_Available_Vacations(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal IsHalfDayVacation As Boolean) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetEmployee_Available_Vacations", New Object() {SecStr, ServerIP, DBName, Worker, FromDate, ToDate, IsHalfDayVacation})
            ' A missing table in the response gives Nothing here.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployee_Available_VacationsAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal IsHalfDayVacation As Boolean)
            ' Forwards the seven values and Nothing. IsHalfDayVacation stays last before the
            ' state.
            Me.GetEmployee_Available_VacationsAsync(SecStr, ServerIP, DBName, Worker, FromDate, ToDate, IsHalfDayVacation, Nothing)
        End Sub

        Public Overloads Sub GetEmployee_Available_VacationsAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal IsHalfDayVacation As Boolean, ByVal userState As Object)
            If (Me.GetEmployee_Available_VacationsOperationCompleted Is Nothing) Then
                Me.GetEmployee_Available_VacationsOperationCompleted = AddressOf Me.OnGetEmployee_Available_VacationsOperationCompleted
            End If
            ' IsHalfDayVacation is the seventh and final request value.
            Me.InvokeAsync("GetEmployee_Available_Vacations", New Object() {SecStr, ServerIP, DBName, Worker, FromDate, ToDate, IsHalfDayVacation}, Me.GetEmployee_Available_VacationsOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployee_Available_VacationsCompleted.
        ''' </summary>
        Private Sub OnGetEmployee_Available_VacationsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployee_Available_VacationsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployee_Available_VacationsCompleted(Me, New GetEmployee_Available_VacationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The grouped summary uses the same Worker, FromDate and ToDate form as the loans query
        ''' below.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeVacations_GroupedSummary", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeVacations_GroupedSummary(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetEmployeeVacations_GroupedSummary", New Object() {SecStr, ServerIP, DBName, Worker, FromDate, ToDate})
            ' Returns Nothing when the response holds no table.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployeeVacations_GroupedSummaryAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer)
            ' Forwards Worker, FromDate and ToDate and appends Nothing.
            Me.GetEmployeeVacations_GroupedSummaryAsync(SecStr, ServerIP, DBName, Worker, FromDate, ToDate, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeVacations_GroupedSummaryAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal userState As Object)
            If (Me.GetEmployeeVacations_GroupedSummaryOperationCompleted Is Nothing) Then
                Me.GetEmployeeVacations_GroupedSummaryOperationCompleted = AddressOf Me.OnGetEmployeeVacations_GroupedSummaryOperationCompleted
            End If
            ' Same six values as the blocking summary call.
            Me.InvokeAsync("GetEmployeeVacations_GroupedSummary", New Object() {SecStr, ServerIP, DBName, Worker, FromDate, ToDate}, Me.GetEmployeeVacations_GroupedSummaryOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeVacations_GroupedSummaryCompleted.
        ''' </summary>
        Private Sub OnGetEmployeeVacations_GroupedSummaryOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeVacations_GroupedSummaryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeVacations_GroupedSummaryCompleted(Me, New GetEmployeeVacations_GroupedSummaryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same parameter shape as the grouped vacation summary. Only the operation name differs,
        ''' so the name string alone decides which table is returned.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeLoans_WebPortal_New", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeLoans_WebPortal_New(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetEmployeeLoans_WebPortal_New", New Object() {SecStr, ServerIP, DBName, Worker, FromDate, ToDate})
            ' Returns the loans table as sent, or Nothing if none came back.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployeeLoans_WebPortal_NewAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer)
            ' Forwards the six values and Nothing as the state.
            Me.GetEmployeeLoans_WebPortal_NewAsync(SecStr, ServerIP, DBName, Worker, FromDate, ToDate, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeLoans_WebPortal_NewAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal userState As Object)
            If (Me.GetEmployeeLoans_WebPortal_NewOperationCompleted Is Nothing) Then
                Me.GetEmployeeLoans_WebPortal_NewOperationCompleted = AddressOf Me.OnGetEmployeeLoans_WebPortal_NewOperationCompleted
            End If
            ' Identical in shape to the summary call. The operation name decides which table the
            ' service builds.
            Me.InvokeAsync("GetEmployeeLoans_WebPortal_New", New Object() {SecStr, ServerIP, DBName, Worker, FromDate, ToDate}, Me.GetEmployeeLoans_WebPortal_NewOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeLoans_WebPortal_NewCompleted.
        ''' </summary>
        Private Sub OnGetEmployeeLoans_WebPortal_NewOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeLoans_WebPortal_NewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeLoans_WebPortal_NewCompleted(Me, New GetEmployeeLoans_WebPortal_NewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns an ArrivalAndDeparture object instead of a table. Its fields are filled from the
        ''' response by the XML serializer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeDefaultArrivalDeparture", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeDefaultArrivalDeparture(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer) As ArrivalAndDeparture
            Dim results() As Object = Me.Invoke("GetEmployeeDefaultArrivalDeparture", New Object() {SecStr, ServerIP, DBName, Worker})
            ' Returns Nothing if the response has no ArrivalAndDeparture element.
            Return CType(results(0),ArrivalAndDeparture)
        End Function

        Public Overloads Sub GetEmployeeDefaultArrivalDepartureAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer)
            ' Forwards Worker and Nothing as the state.
            Me.GetEmployeeDefaultArrivalDepartureAsync(SecStr, ServerIP, DBName, Worker, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeDefaultArrivalDepartureAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal userState As Object)
            If (Me.GetEmployeeDefaultArrivalDepartureOperationCompleted Is Nothing) Then
                Me.GetEmployeeDefaultArrivalDepartureOperationCompleted = AddressOf Me.OnGetEmployeeDefaultArrivalDepartureOperationCompleted
            End If
            ' Sends the four values in the background.
            Me.InvokeAsync("GetEmployeeDefaultArrivalDeparture", New Object() {SecStr, ServerIP, DBName, Worker}, Me.GetEmployeeDefaultArrivalDepartureOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeDefaultArrivalDepartureCompleted with the object inside Results.
        ''' </summary>
        Private Sub OnGetEmployeeDefaultArrivalDepartureOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeDefaultArrivalDepartureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeDefaultArrivalDepartureCompleted(Me, New GetEmployeeDefaultArrivalDepartureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The worker is the only filter besides the common leading values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeFamilies_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeFamilies_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetEmployeeFamilies_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker})
            ' Returns Nothing when no family table comes back.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployeeFamilies_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer)
            ' Forwards Worker and Nothing.
            Me.GetEmployeeFamilies_WebPortalAsync(SecStr, ServerIP, DBName, Worker, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeFamilies_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal userState As Object)
            If (Me.GetEmployeeFamilies_WebPortalOperationCompleted Is Nothing) Then
                Me.GetEmployeeFamilies_WebPortalOperationCompleted = AddressOf Me.OnGetEmployeeFamilies_WebPortalOperationCompleted
            End If
            ' Same four values as the blocking family query.
            Me.InvokeAsync("GetEmployeeFamilies_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker}, Me.GetEmployeeFamilies_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeFamilies_WebPortalCompleted.
        ''' </summary>
        Private Sub OnGetEmployeeFamilies_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeFamilies_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeFamilies_WebPortalCompleted(Me, New GetEmployeeFamilies_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same four arguments as the family query. The operation name string alone selects which
        ''' table comes back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeBasicData_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeBasicData_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetEmployeeBasicData_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker})
            ' Returns the basic data table, or Nothing if the response has none.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployeeBasicData_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer)
            ' Forwards Worker and Nothing as the state.
            Me.GetEmployeeBasicData_WebPortalAsync(SecStr, ServerIP, DBName, Worker, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeBasicData_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal userState As Object)
            If (Me.GetEmployeeBasicData_WebPortalOperationCompleted Is Nothing) Then
                Me.GetEmployeeBasicData_WebPortalOperationCompleted = AddressOf Me.OnGetEmployeeBasicData_WebPortalOperationCompleted
            End If
            ' Sends the same four values as the family query under a different operation name.
            Me.InvokeAsync("GetEmployeeBasicData_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker}, Me.GetEmployeeBasicData_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeBasicData_WebPortalCompleted.
        ''' </summary>
        Private Sub OnGetEmployeeBasicData_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeBasicData_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeBasicData_WebPortalCompleted(Me, New GetEmployeeBasicData_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns a DataSet rather than a DataTable, unlike the basic data query with the same
        ''' arguments.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeJobDetails_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeJobDetails_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer) As Global.System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetEmployeeJobDetails_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker})
            ' Cast to DataSet, so code written for the DataTable queries cannot take this result
            ' unchanged.
            Return CType(results(0),Global.System.Data.DataSet)
        End Function

        Public Overloads Sub GetEmployeeJobDetails_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer)
            ' Forwards Worker and Nothing.
            Me.GetEmployeeJobDetails_WebPortalAsync(SecStr, ServerIP, DBName, Worker, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeJobDetails_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal userState As Object)
            If (Me.GetEmployeeJobDetails_WebPortalOperationCompleted Is Nothing) Then
                Me.GetEmployeeJobDetails_WebPortalOperationCompleted = AddressOf Me.OnGetEmployeeJobDetails_WebPortalOperationCompleted
            End If
            ' Sends the four values in the background. The DataSet arrives through the event.
            Me.InvokeAsync("GetEmployeeJobDetails_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker}, Me.GetEmployeeJobDetails_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeJobDetails_WebPortalCompleted.
        ''' </summary>
        Private Sub OnGetEmployeeJobDetails_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeJobDetails_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeJobDetails_WebPortalCompleted(Me, New GetEmployeeJobDetails_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Dates go as day, month and year triplets, in the same order as the attendance log query.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeShifts_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeShifts_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetEmployeeShifts_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear})
            ' Returns Nothing when the response has no table.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployeeShifts_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer)
            ' Forwards both date triplets and Nothing as the state.
            Me.GetEmployeeShifts_WebPortalAsync(SecStr, ServerIP, DBName, Worker, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeShifts_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal FromDay As Integer, ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToDay As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer, ByVal userState As Object)
            If (Me.GetEmployeeShifts_WebPortalOperationCompleted Is Nothing) Then
                Me.GetEmployeeShifts_WebPortalOperationCompleted = AddressOf Me.OnGetEmployeeShifts_WebPortalOperationCompleted
            End If
            ' Same ten-value order as the attendance log call.
            Me.InvokeAsync("GetEmployeeShifts_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker, FromDay, FromMonth, FromYear, ToDay, ToMonth, ToYear}, Me.GetEmployeeShifts_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeShifts_WebPortalCompleted.
        ''' </summary>
        Private Sub OnGetEmployeeShifts_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeShifts_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeShifts_WebPortalCompleted(Me, New GetEmployeeShifts_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns the list of papers for one worker. The files themselves come through
        ''' DownloadOfficialPaper_WebPortal, one per call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeeOfficialPapers_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeeOfficialPapers_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("GetEmployeeOfficialPapers_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker})
            ' Returns the paper list, or Nothing if none came back.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployeeOfficialPapers_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer)
            ' Forwards Worker and Nothing.
            Me.GetEmployeeOfficialPapers_WebPortalAsync(SecStr, ServerIP, DBName, Worker, Nothing)
        End Sub

        Public Overloads Sub GetEmployeeOfficialPapers_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal userState As Object)
            If (Me.GetEmployeeOfficialPapers_WebPortalOperationCompleted Is Nothing) Then
                Me.GetEmployeeOfficialPapers_WebPortalOperationCompleted = AddressOf Me.OnGetEmployeeOfficialPapers_WebPortalOperationCompleted
            End If
            ' Sends the four values in the background.
            Me.InvokeAsync("GetEmployeeOfficialPapers_WebPortal", New Object() {SecStr, ServerIP, DBName, Worker}, Me.GetEmployeeOfficialPapers_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeeOfficialPapers_WebPortalCompleted.
        ''' </summary>
        Private Sub OnGetEmployeeOfficialPapers_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeeOfficialPapers_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeeOfficialPapers_WebPortalCompleted(Me, New GetEmployeeOfficialPapers_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Section, Sector and Depart come in this order here. Get_WorkersLogs takes Section,
        ''' Department and Sector instead, and all of them are Integers. Copying arguments between
        ''' the two calls without reordering compiles but filters on the wrong fields.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetEmployeesData_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEmployeesData_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Section As Integer, ByVal Sector As Integer, ByVal Depart As Integer, ByVal Name As String) As System.Data.DataTable
            ' Name is the only String filter and goes last.
            Dim results() As Object = Me.Invoke("GetEmployeesData_WebPortal", New Object() {SecStr, ServerIP, DBName, Section, Sector, Depart, Name})
            ' Returns Nothing when the response carries no table.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetEmployeesData_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Section As Integer, ByVal Sector As Integer, ByVal Depart As Integer, ByVal Name As String)
            ' Forwards the seven filter values and Nothing, keeping Section, Sector, Depart in
            ' that order.
            Me.GetEmployeesData_WebPortalAsync(SecStr, ServerIP, DBName, Section, Sector, Depart, Name, Nothing)
        End Sub

        Public Overloads Sub GetEmployeesData_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Section As Integer, ByVal Sector As Integer, ByVal Depart As Integer, ByVal Name As String, ByVal userState As Object)
            If (Me.GetEmployeesData_WebPortalOperationCompleted Is Nothing) Then
                Me.GetEmployeesData_WebPortalOperationCompleted = AddressOf Me.OnGetEmployeesData_WebPortalOperationCompleted
            End If
            ' The array keeps Name last, after the three Integer filters.
            Me.InvokeAsync("GetEmployeesData_WebPortal", New Object() {SecStr, ServerIP, DBName, Section, Sector, Depart, Name}, Me.GetEmployeesData_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetEmployeesData_WebPortalCompleted.
        ''' </summary>
        Private Sub OnGetEmployeesData_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEmployeesData_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetEmployeesData_WebPortalCompleted(Me, New GetEmployeesData_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes a single paper key and returns a FileInfo object built by the XML serializer from
        ''' the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/DownloadOfficialPaper_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DownloadOfficialPaper_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal OfficialPaper As Integer) As FileInfo
            Dim results() As Object = Me.Invoke("DownloadOfficialPaper_WebPortal", New Object() {SecStr, ServerIP, DBName, OfficialPaper})
            ' Returns Nothing when the response has no FileInfo element.
            Return CType(results(0),FileInfo)
        End Function

        Public Overloads Sub DownloadOfficialPaper_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal OfficialPaper As Integer)
            ' Forwards OfficialPaper and Nothing as the state.
            Me.DownloadOfficialPaper_WebPortalAsync(SecStr, ServerIP, DBName, OfficialPaper, Nothing)
        End Sub

        Public Overloads Sub DownloadOfficialPaper_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal OfficialPaper As Integer, ByVal userState As Object)
            If (Me.DownloadOfficialPaper_WebPortalOperationCompleted Is Nothing) Then
                Me.DownloadOfficialPaper_WebPortalOperationCompleted = AddressOf Me.OnDownloadOfficialPaper_WebPortalOperationCompleted
            End If
            ' One paper per call. Several downloads at once need distinct userState objects
            ' through this overload.
            Me.InvokeAsync("DownloadOfficialPaper_WebPortal", New Object() {SecStr, ServerIP, DBName, OfficialPaper}, Me.DownloadOfficialPaper_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises DownloadOfficialPaper_WebPortalCompleted with the FileInfo inside Results.
        ''' </summary>
        Private Sub OnDownloadOfficialPaper_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.DownloadOfficialPaper_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DownloadOfficialPaper_WebPortalCompleted(Me, New DownloadOfficialPaper_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes only the three common leading values. The Integer is passed back unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetMaxPermissionDurationMinutes", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMaxPermissionDurationMinutes(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String) As Integer
            Dim results() As Object = Me.Invoke("GetMaxPermissionDurationMinutes", New Object() {SecStr, ServerIP, DBName})
            ' The cast unboxes the Integer that the service returned.
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub GetMaxPermissionDurationMinutesAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String)
            ' Forwards the three common values and Nothing.
            Me.GetMaxPermissionDurationMinutesAsync(SecStr, ServerIP, DBName, Nothing)
        End Sub

        Public Overloads Sub GetMaxPermissionDurationMinutesAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal userState As Object)
            If (Me.GetMaxPermissionDurationMinutesOperationCompleted Is Nothing) Then
                Me.GetMaxPermissionDurationMinutesOperationCompleted = AddressOf Me.OnGetMaxPermissionDurationMinutesOperationCompleted
            End If
            ' Only the three leading values are sent.
            Me.InvokeAsync("GetMaxPermissionDurationMinutes", New Object() {SecStr, ServerIP, DBName}, Me.GetMaxPermissionDurationMinutesOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetMaxPermissionDurationMinutesCompleted.
        ''' </summary>
        Private Sub OnGetMaxPermissionDurationMinutesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMaxPermissionDurationMinutesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMaxPermissionDurationMinutesCompleted(Me, New GetMaxPermissionDurationMinutesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The whole Workers array is serialized into one request, so the request size grows with
        ''' the number of workers. NewRecordsOnly and Scode are sent as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/ImportMobileTrackingData", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportMobileTrackingData(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Workers() As WorkerInfo, ByVal NewRecordsOnly As Boolean, ByVal Scode As Integer) As Boolean
            ' Eight values. Workers sits between ToDate and NewRecordsOnly.
            Dim results() As Object = Me.Invoke("ImportMobileTrackingData", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate, Workers, NewRecordsOnly, Scode})
            ' True or False is the service's answer to the import.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub ImportMobileTrackingDataAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Workers() As WorkerInfo, ByVal NewRecordsOnly As Boolean, ByVal Scode As Integer)
            ' Forwards the array reference and the other values, and appends Nothing.
            Me.ImportMobileTrackingDataAsync(SecStr, ServerIP, DBName, FromDate, ToDate, Workers, NewRecordsOnly, Scode, Nothing)
        End Sub

        Public Overloads Sub ImportMobileTrackingDataAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Workers() As WorkerInfo, ByVal NewRecordsOnly As Boolean, ByVal Scode As Integer, ByVal userState As Object)
            If (Me.ImportMobileTrackingDataOperationCompleted Is Nothing) Then
                Me.ImportMobileTrackingDataOperationCompleted = AddressOf Me.OnImportMobileTrackingDataOperationCompleted
            End If
            ' The Workers array is read when the background request is serialized. Changing its
            ' elements before then changes what is sent.
            Me.InvokeAsync("ImportMobileTrackingData", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate, Workers, NewRecordsOnly, Scode}, Me.ImportMobileTrackingDataOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises ImportMobileTrackingDataCompleted.
        ''' </summary>
        Private Sub OnImportMobileTrackingDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportMobileTrackingDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportMobileTrackingDataCompleted(Me, New ImportMobileTrackingDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This variant takes one Worker and an Email instead of the Workers array. The other
        ''' parameters keep the same order as ImportMobileTrackingData.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/ImportMobileTrackingData_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportMobileTrackingData_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Worker As Integer, ByVal Email As String) As Boolean
            Dim results() As Object = Me.Invoke("ImportMobileTrackingData_WebPortal", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate, Worker, Email})
            ' True or False comes from the service.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub ImportMobileTrackingData_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Worker As Integer, ByVal Email As String)
            ' Forwards the seven values and Nothing, keeping Email last.
            Me.ImportMobileTrackingData_WebPortalAsync(SecStr, ServerIP, DBName, FromDate, ToDate, Worker, Email, Nothing)
        End Sub

        Public Overloads Sub ImportMobileTrackingData_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Worker As Integer, ByVal Email As String, ByVal userState As Object)
            If (Me.ImportMobileTrackingData_WebPortalOperationCompleted Is Nothing) Then
                Me.ImportMobileTrackingData_WebPortalOperationCompleted = AddressOf Me.OnImportMobileTrackingData_WebPortalOperationCompleted
            End If
            ' Worker and Email take the place of the Workers array at positions six and seven.
            Me.InvokeAsync("ImportMobileTrackingData_WebPortal", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate, Worker, Email}, Me.ImportMobileTrackingData_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises ImportMobileTrackingData_WebPortalCompleted.
        ''' </summary>
        Private Sub OnImportMobileTrackingData_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.ImportMobileTrackingData_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ImportMobileTrackingData_WebPortalCompleted(Me, New ImportMobileTrackingData_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The date range comes before Worker here, the reverse of most worker queries, where
        ''' Worker comes first.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetMobileTrackingDataTbl_WebPortal", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMobileTrackingDataTbl_WebPortal(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Worker As Integer) As System.Data.DataTable
            ' The array keeps FromDate, ToDate, Worker in that order.
            Dim results() As Object = Me.Invoke("GetMobileTrackingDataTbl_WebPortal", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate, Worker})
            ' Returns Nothing when no table comes back.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub GetMobileTrackingDataTbl_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Worker As Integer)
            ' Forwards the date range before Worker, as in the blocking method, and appends
            ' Nothing.
            Me.GetMobileTrackingDataTbl_WebPortalAsync(SecStr, ServerIP, DBName, FromDate, ToDate, Worker, Nothing)
        End Sub

        Public Overloads Sub GetMobileTrackingDataTbl_WebPortalAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Worker As Integer, ByVal userState As Object)
            If (Me.GetMobileTrackingDataTbl_WebPortalOperationCompleted Is Nothing) Then
                Me.GetMobileTrackingDataTbl_WebPortalOperationCompleted = AddressOf Me.OnGetMobileTrackingDataTbl_WebPortalOperationCompleted
            End If
            ' FromDate and ToDate come before Worker here too.
            Me.InvokeAsync("GetMobileTrackingDataTbl_WebPortal", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate, Worker}, Me.GetMobileTrackingDataTbl_WebPortalOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetMobileTrackingDataTbl_WebPortalCompleted.
        ''' </summary>
        Private Sub OnGetMobileTrackingDataTbl_WebPortalOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMobileTrackingDataTbl_WebPortalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMobileTrackingDataTbl_WebPortalCompleted(Me, New GetMobileTrackingDataTbl_WebPortalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Returns a DataSet. WorkerName is a String filter sent after the date range.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/Get_Employees_NotExisting", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_Employees_NotExisting(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal WorkerName As String) As Global.System.Data.DataSet
            ' WorkerName is the sixth value, after the date range.
            Dim results() As Object = Me.Invoke("Get_Employees_NotExisting", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate, WorkerName})
            ' Returns Nothing if the response holds no DataSet.
            Return CType(results(0),Global.System.Data.DataSet)
        End Function

        Public Overloads Sub Get_Employees_NotExistingAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal WorkerName As String)
            ' Forwards the six values and Nothing.
            Me.Get_Employees_NotExistingAsync(SecStr, ServerIP, DBName, FromDate, ToDate, WorkerName, Nothing)
        End Sub

        Public Overloads Sub Get_Employees_NotExistingAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal WorkerName As String, ByVal userState As Object)
            If (Me.Get_Employees_NotExistingOperationCompleted Is Nothing) Then
                Me.Get_Employees_NotExistingOperationCompleted = AddressOf Me.OnGet_Employees_NotExistingOperationCompleted
            End If
            ' Sends the same six values in the background.
            Me.InvokeAsync("Get_Employees_NotExisting", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate, WorkerName}, Me.Get_Employees_NotExistingOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises Get_Employees_NotExistingCompleted with the DataSet in Results.
        ''' </summary>
        Private Sub OnGet_Employees_NotExistingOperationCompleted(ByVal arg As Object)
            If (Not (Me.Get_Employees_NotExistingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Get_Employees_NotExistingCompleted(Me, New Get_Employees_NotExistingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes only a date range after the common leading values, with no worker filter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/Get_Employees_Notifications", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_Employees_Notifications(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("Get_Employees_Notifications", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate})
            ' Returns Nothing when no table comes back.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub Get_Employees_NotificationsAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer)
            ' Forwards the date range and Nothing as the state.
            Me.Get_Employees_NotificationsAsync(SecStr, ServerIP, DBName, FromDate, ToDate, Nothing)
        End Sub

        Public Overloads Sub Get_Employees_NotificationsAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal userState As Object)
            If (Me.Get_Employees_NotificationsOperationCompleted Is Nothing) Then
                Me.Get_Employees_NotificationsOperationCompleted = AddressOf Me.OnGet_Employees_NotificationsOperationCompleted
            End If
            ' Only five values are sent, ending with ToDate.
            Me.InvokeAsync("Get_Employees_Notifications", New Object() {SecStr, ServerIP, DBName, FromDate, ToDate}, Me.Get_Employees_NotificationsOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises Get_Employees_NotificationsCompleted.
        ''' </summary>
        Private Sub OnGet_Employees_NotificationsOperationCompleted(ByVal arg As Object)
            If (Not (Me.Get_Employees_NotificationsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Get_Employees_NotificationsCompleted(Me, New Get_Employees_NotificationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' ShowOnline is an Integer, not a Boolean, and is sent as given. The order is Serial,
        ''' Section, Department, Sector. This differs from GetEmployeesData_WebPortal, which puts
        ''' Sector before Depart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/Get_WorkersLogs", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_WorkersLogs(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal ShowOnline As Integer, ByVal Serial As Integer, ByVal Section As Integer, ByVal Department As Integer, ByVal Sector As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal GetAllData_DueDate As Boolean) As System.Data.DataTable
            ' Eleven values. GetAllData_DueDate is the only Boolean and comes last.
            Dim results() As Object = Me.Invoke("Get_WorkersLogs", New Object() {SecStr, ServerIP, DBName, ShowOnline, Serial, Section, Department, Sector, FromDate, ToDate, GetAllData_DueDate})
            ' Returns Nothing when the response has no table.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub Get_WorkersLogsAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal ShowOnline As Integer, ByVal Serial As Integer, ByVal Section As Integer, ByVal Department As Integer, ByVal Sector As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal GetAllData_DueDate As Boolean)
            ' Forwards all eleven values and Nothing, keeping GetAllData_DueDate last.
            Me.Get_WorkersLogsAsync(SecStr, ServerIP, DBName, ShowOnline, Serial, Section, Department, Sector, FromDate, ToDate, GetAllData_DueDate, Nothing)
        End Sub

        Public Overloads Sub Get_WorkersLogsAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal ShowOnline As Integer, ByVal Serial As Integer, ByVal Section As Integer, ByVal Department As Integer, ByVal Sector As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal GetAllData_DueDate As Boolean, ByVal userState As Object)
            If (Me.Get_WorkersLogsOperationCompleted Is Nothing) Then
                Me.Get_WorkersLogsOperationCompleted = AddressOf Me.OnGet_WorkersLogsOperationCompleted
            End If
            ' Same eleven-value order as Get_WorkersLogs, with Department before Sector.
            Me.InvokeAsync("Get_WorkersLogs", New Object() {SecStr, ServerIP, DBName, ShowOnline, Serial, Section, Department, Sector, FromDate, ToDate, GetAllData_DueDate}, Me.Get_WorkersLogsOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises Get_WorkersLogsCompleted.
        ''' </summary>
        Private Sub OnGet_WorkersLogsOperationCompleted(ByVal arg As Object)
            If (Not (Me.Get_WorkersLogsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Get_WorkersLogsCompleted(Me, New Get_WorkersLogsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Serial here is the key of a log entry, passed on as is.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/Get_Employee_WorkerLog_Attachment", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_Employee_WorkerLog_Attachment(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("Get_Employee_WorkerLog_Attachment", New Object() {SecStr, ServerIP, DBName, Serial})
            ' Returns the attachment table, or Nothing if none came back.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub Get_Employee_WorkerLog_AttachmentAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer)
            ' Forwards Serial and Nothing.
            Me.Get_Employee_WorkerLog_AttachmentAsync(SecStr, ServerIP, DBName, Serial, Nothing)
        End Sub

        Public Overloads Sub Get_Employee_WorkerLog_AttachmentAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal userState As Object)
            If (Me.Get_Employee_WorkerLog_AttachmentOperationCompleted Is Nothing) Then
                Me.Get_Employee_WorkerLog_AttachmentOperationCompleted = AddressOf Me.OnGet_Employee_WorkerLog_AttachmentOperationCompleted
            End If
            ' Sends the four values in the background.
            Me.InvokeAsync("Get_Employee_WorkerLog_Attachment", New Object() {SecStr, ServerIP, DBName, Serial}, Me.Get_Employee_WorkerLog_AttachmentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises Get_Employee_WorkerLog_AttachmentCompleted.
        ''' </summary>
        Private Sub OnGet_Employee_WorkerLog_AttachmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.Get_Employee_WorkerLog_AttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Get_Employee_WorkerLog_AttachmentCompleted(Me, New Get_Employee_WorkerLog_AttachmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The result is an enum, so a result member the service adds without a matching one here
        ''' makes the call throw on deserialization.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/DeleteTimeSheet_Project", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteTimeSheet_Project(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer) As EnumDeleteTS_Project
            Dim results() As Object = Me.Invoke("DeleteTimeSheet_Project", New Object() {SecStr, ServerIP, DBName, Serial})
            ' The cast unboxes the EnumDeleteTS_Project value that the serializer already built.
            Return CType(results(0),EnumDeleteTS_Project)
        End Function

        Public Overloads Sub DeleteTimeSheet_ProjectAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer)
            ' Forwards Serial and Nothing as the state.
            Me.DeleteTimeSheet_ProjectAsync(SecStr, ServerIP, DBName, Serial, Nothing)
        End Sub

        Public Overloads Sub DeleteTimeSheet_ProjectAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal userState As Object)
            If (Me.DeleteTimeSheet_ProjectOperationCompleted Is Nothing) Then
                Me.DeleteTimeSheet_ProjectOperationCompleted = AddressOf Me.OnDeleteTimeSheet_ProjectOperationCompleted
            End If
            ' Sends the four values. The delete result arrives only through the event.
            Me.InvokeAsync("DeleteTimeSheet_Project", New Object() {SecStr, ServerIP, DBName, Serial}, Me.DeleteTimeSheet_ProjectOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises DeleteTimeSheet_ProjectCompleted.
        ''' </summary>
        Private Sub OnDeleteTimeSheet_ProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteTimeSheet_ProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteTimeSheet_ProjectCompleted(Me, New DeleteTimeSheet_ProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Has exactly the same signature as SaveTimeSheet_WorkType, so only the operation name
        ''' decides which list is written. Status is a plain Integer, not an enum.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/SaveTimeSheet_Project", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveTimeSheet_Project(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal Name As String, ByVal Status As Integer, ByVal Worker As Integer, ByVal Description As String) As SaveResult
            ' Serial, Status and Worker are all Integers, at positions four, six and seven.
            Dim results() As Object = Me.Invoke("SaveTimeSheet_Project", New Object() {SecStr, ServerIP, DBName, Serial, Name, Status, Worker, Description})
            ' Returns Nothing if the response carries no SaveResult element.
            Return CType(results(0),SaveResult)
        End Function

        Public Overloads Sub SaveTimeSheet_ProjectAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal Name As String, ByVal Status As Integer, ByVal Worker As Integer, ByVal Description As String)
            ' Forwards the eight values and Nothing.
            Me.SaveTimeSheet_ProjectAsync(SecStr, ServerIP, DBName, Serial, Name, Status, Worker, Description, Nothing)
        End Sub

        Public Overloads Sub SaveTimeSheet_ProjectAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal Name As String, ByVal Status As Integer, ByVal Worker As Integer, ByVal Description As String, ByVal userState As Object)
            If (Me.SaveTimeSheet_ProjectOperationCompleted Is Nothing) Then
                Me.SaveTimeSheet_ProjectOperationCompleted = AddressOf Me.OnSaveTimeSheet_ProjectOperationCompleted
            End If
            ' Same order as SaveTimeSheet_Project: Serial, Name, Status, Worker, Description.
            Me.InvokeAsync("SaveTimeSheet_Project", New Object() {SecStr, ServerIP, DBName, Serial, Name, Status, Worker, Description}, Me.SaveTimeSheet_ProjectOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises SaveTimeSheet_ProjectCompleted with the SaveResult in Results.
        ''' </summary>
        Private Sub OnSaveTimeSheet_ProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveTimeSheet_ProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveTimeSheet_ProjectCompleted(Me, New SaveTimeSheet_ProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The parameter is named WorkerSerial, not Worker. The element name on the wire follows
        ''' it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/Get_TimeSheetProjects_DataTable", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_TimeSheetProjects_DataTable(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal WorkerSerial As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("Get_TimeSheetProjects_DataTable", New Object() {SecStr, ServerIP, DBName, WorkerSerial})
            ' Returns Nothing when no table comes back.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub Get_TimeSheetProjects_DataTableAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal WorkerSerial As Integer)
            ' Forwards WorkerSerial and Nothing.
            Me.Get_TimeSheetProjects_DataTableAsync(SecStr, ServerIP, DBName, WorkerSerial, Nothing)
        End Sub

        Public Overloads Sub Get_TimeSheetProjects_DataTableAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal WorkerSerial As Integer, ByVal userState As Object)
            If (Me.Get_TimeSheetProjects_DataTableOperationCompleted Is Nothing) Then
                Me.Get_TimeSheetProjects_DataTableOperationCompleted = AddressOf Me.OnGet_TimeSheetProjects_DataTableOperationCompleted
            End If
            ' The fourth value goes out under the element name WorkerSerial.
            Me.InvokeAsync("Get_TimeSheetProjects_DataTable", New Object() {SecStr, ServerIP, DBName, WorkerSerial}, Me.Get_TimeSheetProjects_DataTableOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises Get_TimeSheetProjects_DataTableCompleted.
        ''' </summary>
        Private Sub OnGet_TimeSheetProjects_DataTableOperationCompleted(ByVal arg As Object)
            If (Not (Me.Get_TimeSheetProjects_DataTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Get_TimeSheetProjects_DataTableCompleted(Me, New Get_TimeSheetProjects_DataTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This is the work type counterpart of DeleteTimeSheet_Project, with its own result enum.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/DeleteTimeSheet_WorkType", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteTimeSheet_WorkType(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer) As EnumDeleteTS_WorkType
            Dim results() As Object = Me.Invoke("DeleteTimeSheet_WorkType", New Object() {SecStr, ServerIP, DBName, Serial})
            ' The cast unboxes the EnumDeleteTS_WorkType value from the response.
            Return CType(results(0),EnumDeleteTS_WorkType)
        End Function

        Public Overloads Sub DeleteTimeSheet_WorkTypeAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer)
            ' Forwards Serial and Nothing.
            Me.DeleteTimeSheet_WorkTypeAsync(SecStr, ServerIP, DBName, Serial, Nothing)
        End Sub

        Public Overloads Sub DeleteTimeSheet_WorkTypeAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal userState As Object)
            If (Me.DeleteTimeSheet_WorkTypeOperationCompleted Is Nothing) Then
                Me.DeleteTimeSheet_WorkTypeOperationCompleted = AddressOf Me.OnDeleteTimeSheet_WorkTypeOperationCompleted
            End If
            ' Same four values as the project delete, sent under the work type operation name.
            Me.InvokeAsync("DeleteTimeSheet_WorkType", New Object() {SecStr, ServerIP, DBName, Serial}, Me.DeleteTimeSheet_WorkTypeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises DeleteTimeSheet_WorkTypeCompleted.
        ''' </summary>
        Private Sub OnDeleteTimeSheet_WorkTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteTimeSheet_WorkTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteTimeSheet_WorkTypeCompleted(Me, New DeleteTimeSheet_WorkTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same shape and order as SaveTimeSheet_Project.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/SaveTimeSheet_WorkType", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveTimeSheet_WorkType(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal Name As String, ByVal Status As Integer, ByVal Worker As Integer, ByVal Description As String) As SaveResult
            Dim results() As Object = Me.Invoke("SaveTimeSheet_WorkType", New Object() {SecStr, ServerIP, DBName, Serial, Name, Status, Worker, Description})
            ' Returns Nothing if no SaveResult element comes back.
            Return CType(results(0),SaveResult)
        End Function

        Public Overloads Sub SaveTimeSheet_WorkTypeAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal Name As String, ByVal Status As Integer, ByVal Worker As Integer, ByVal Description As String)
            ' Forwards the eight values and Nothing.
            Me.SaveTimeSheet_WorkTypeAsync(SecStr, ServerIP, DBName, Serial, Name, Status, Worker, Description, Nothing)
        End Sub

        Public Overloads Sub SaveTimeSheet_WorkTypeAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Serial As Integer, ByVal Name As String, ByVal Status As Integer, ByVal Worker As Integer, ByVal Description As String, ByVal userState As Object)
            If (Me.SaveTimeSheet_WorkTypeOperationCompleted Is Nothing) Then
                Me.SaveTimeSheet_WorkTypeOperationCompleted = AddressOf Me.OnSaveTimeSheet_WorkTypeOperationCompleted
            End If
            ' Identical array to the project save. Only the operation name differs.
            Me.InvokeAsync("SaveTimeSheet_WorkType", New Object() {SecStr, ServerIP, DBName, Serial, Name, Status, Worker, Description}, Me.SaveTimeSheet_WorkTypeOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises SaveTimeSheet_WorkTypeCompleted.
        ''' </summary>
        Private Sub OnSaveTimeSheet_WorkTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveTimeSheet_WorkTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveTimeSheet_WorkTypeCompleted(Me, New SaveTimeSheet_WorkTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same arguments as Get_TimeSheetProjects_DataTable, and only the name string selects
        ''' which table comes back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/Get_TimeSheetWorkTypes_DataTable", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_TimeSheetWorkTypes_DataTable(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal WorkerSerial As Integer) As System.Data.DataTable
            Dim results() As Object = Me.Invoke("Get_TimeSheetWorkTypes_DataTable", New Object() {SecStr, ServerIP, DBName, WorkerSerial})
            ' Returns Nothing when the response has no table.
            Return CType(results(0),System.Data.DataTable)
        End Function

        Public Overloads Sub Get_TimeSheetWorkTypes_DataTableAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal WorkerSerial As Integer)
            ' Forwards WorkerSerial and Nothing.
            Me.Get_TimeSheetWorkTypes_DataTableAsync(SecStr, ServerIP, DBName, WorkerSerial, Nothing)
        End Sub

        Public Overloads Sub Get_TimeSheetWorkTypes_DataTableAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal WorkerSerial As Integer, ByVal userState As Object)
            If (Me.Get_TimeSheetWorkTypes_DataTableOperationCompleted Is Nothing) Then
                Me.Get_TimeSheetWorkTypes_DataTableOperationCompleted = AddressOf Me.OnGet_TimeSheetWorkTypes_DataTableOperationCompleted
            End If
            ' Sends the four values under the work type list operation name.
            Me.InvokeAsync("Get_TimeSheetWorkTypes_DataTable", New Object() {SecStr, ServerIP, DBName, WorkerSerial}, Me.Get_TimeSheetWorkTypes_DataTableOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises Get_TimeSheetWorkTypes_DataTableCompleted.
        ''' </summary>
        Private Sub OnGet_TimeSheetWorkTypes_DataTableOperationCompleted(ByVal arg As Object)
            If (Not (Me.Get_TimeSheetWorkTypes_DataTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Get_TimeSheetWorkTypes_DataTableCompleted(Me, New Get_TimeSheetWorkTypes_DataTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes no ServerIP. KeyName and KeyValue are both Strings and sit next to each other, so
        ''' swapping them compiles.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetZallevexDiffClass", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetZallevexDiffClass(ByVal SecStr As String, ByVal DBName As String, ByVal TableName As EnumTables, ByVal KeyName As String, ByVal KeyValue As String) As DiffClass
            ' Five values. DBName directly follows SecStr because there is no ServerIP between
            ' them.
            Dim results() As Object = Me.Invoke("GetZallevexDiffClass", New Object() {SecStr, DBName, TableName, KeyName, KeyValue})
            ' Returns Nothing if the response has no DiffClass element.
            Return CType(results(0),DiffClass)
        End Function

        Public Overloads Sub GetZallevexDiffClassAsync(ByVal SecStr As String, ByVal DBName As String, ByVal TableName As EnumTables, ByVal KeyName As String, ByVal KeyValue As String)
            ' Forwards the five values and Nothing as the state.
            Me.GetZallevexDiffClassAsync(SecStr, DBName, TableName, KeyName, KeyValue, Nothing)
        End Sub

        Public Overloads Sub GetZallevexDiffClassAsync(ByVal SecStr As String, ByVal DBName As String, ByVal TableName As EnumTables, ByVal KeyName As String, ByVal KeyValue As String, ByVal userState As Object)
            If (Me.GetZallevexDiffClassOperationCompleted Is Nothing) Then
                Me.GetZallevexDiffClassOperationCompleted = AddressOf Me.OnGetZallevexDiffClassOperationCompleted
            End If
            ' TableName is boxed as EnumTables and goes out by member name, as in GetEntitiesTBl.
            Me.InvokeAsync("GetZallevexDiffClass", New Object() {SecStr, DBName, TableName, KeyName, KeyValue}, Me.GetZallevexDiffClassOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetZallevexDiffClassCompleted.
        ''' </summary>
        Private Sub OnGetZallevexDiffClassOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetZallevexDiffClassCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetZallevexDiffClassCompleted(Me, New GetZallevexDiffClassCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' ServerIP comes last here, after KeyValue. Everywhere else it directly follows SecStr.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetZallevexDiffClass_WithServerSelection", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetZallevexDiffClass_WithServerSelection(ByVal SecStr As String, ByVal DBName As String, ByVal TableName As EnumTables, ByVal KeyName As String, ByVal KeyValue As String, ByVal ServerIP As String) As DiffClass
            ' The array mirrors the signature, with ServerIP at the end.
            Dim results() As Object = Me.Invoke("GetZallevexDiffClass_WithServerSelection", New Object() {SecStr, DBName, TableName, KeyName, KeyValue, ServerIP})
            ' Returns Nothing when no DiffClass element comes back.
            Return CType(results(0),DiffClass)
        End Function

        Public Overloads Sub GetZallevexDiffClass_WithServerSelectionAsync(ByVal SecStr As String, ByVal DBName As String, ByVal TableName As EnumTables, ByVal KeyName As String, ByVal KeyValue As String, ByVal ServerIP As String)
            ' Forwards the six values with ServerIP last and appends Nothing.
            Me.GetZallevexDiffClass_WithServerSelectionAsync(SecStr, DBName, TableName, KeyName, KeyValue, ServerIP, Nothing)
        End Sub

        Public Overloads Sub GetZallevexDiffClass_WithServerSelectionAsync(ByVal SecStr As String, ByVal DBName As String, ByVal TableName As EnumTables, ByVal KeyName As String, ByVal KeyValue As String, ByVal ServerIP As String, ByVal userState As Object)
            If (Me.GetZallevexDiffClass_WithServerSelectionOperationCompleted Is Nothing) Then
                Me.GetZallevexDiffClass_WithServerSelectionOperationCompleted = AddressOf Me.OnGetZallevexDiffClass_WithServerSelectionOperationCompleted
            End If
            ' The array ends with ServerIP, matching the blocking variant.
            Me.InvokeAsync("GetZallevexDiffClass_WithServerSelection", New Object() {SecStr, DBName, TableName, KeyName, KeyValue, ServerIP}, Me.GetZallevexDiffClass_WithServerSelectionOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetZallevexDiffClass_WithServerSelectionCompleted.
        ''' </summary>
        Private Sub OnGetZallevexDiffClass_WithServerSelectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetZallevexDiffClass_WithServerSelectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetZallevexDiffClass_WithServerSelectionCompleted(Me, New GetZallevexDiffClass_WithServerSelectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Declared as a Sub, so nothing is read back from the response. The six parameters are
        ''' sent in order like any other call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/KnowEnums", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub KnowEnums(ByVal x1 As WebRequestsTypes, ByVal x2 As EnumReportType, ByVal x3 As EnumDayStatus, ByVal x4 As EnumWebRequestsStatus, ByVal x5 As EnumGender, ByVal x6 As EnumRelationship)
            ' The return value of Invoke is discarded because the operation returns no value.
            Me.Invoke("KnowEnums", New Object() {x1, x2, x3, x4, x5, x6})
        End Sub

        Public Overloads Sub KnowEnumsAsync(ByVal x1 As WebRequestsTypes, ByVal x2 As EnumReportType, ByVal x3 As EnumDayStatus, ByVal x4 As EnumWebRequestsStatus, ByVal x5 As EnumGender, ByVal x6 As EnumRelationship)
            ' Forwards all six values and Nothing as the state.
            Me.KnowEnumsAsync(x1, x2, x3, x4, x5, x6, Nothing)
        End Sub

        Public Overloads Sub KnowEnumsAsync(ByVal x1 As WebRequestsTypes, ByVal x2 As EnumReportType, ByVal x3 As EnumDayStatus, ByVal x4 As EnumWebRequestsStatus, ByVal x5 As EnumGender, ByVal x6 As EnumRelationship, ByVal userState As Object)
            If (Me.KnowEnumsOperationCompleted Is Nothing) Then
                Me.KnowEnumsOperationCompleted = AddressOf Me.OnKnowEnumsOperationCompleted
            End If
            ' Sends the six values. Only Error, Cancelled and UserState come back through the
            ' event.
            Me.InvokeAsync("KnowEnums", New Object() {x1, x2, x3, x4, x5, x6}, Me.KnowEnumsOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' The Results array is not read here.
        ''' </summary>
        Private Sub OnKnowEnumsOperationCompleted(ByVal arg As Object)
            If (Not (Me.KnowEnumsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event uses the framework AsyncCompletedEventArgs and carries no results,
                ' only Error, Cancelled and UserState.
                RaiseEvent KnowEnumsCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same four arguments as the worker data queries. The result is a FileInfo object, as with
        ''' the official paper download.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/GetCompressedFile", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCompressedFile(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer) As FileInfo
            Dim results() As Object = Me.Invoke("GetCompressedFile", New Object() {SecStr, ServerIP, DBName, Worker})
            ' Returns Nothing if the response carries no FileInfo element.
            Return CType(results(0),FileInfo)
        End Function

        Public Overloads Sub GetCompressedFileAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer)
            ' Forwards Worker and Nothing.
            Me.GetCompressedFileAsync(SecStr, ServerIP, DBName, Worker, Nothing)
        End Sub

        Public Overloads Sub GetCompressedFileAsync(ByVal SecStr As String, ByVal ServerIP As String, ByVal DBName As String, ByVal Worker As Integer, ByVal userState As Object)
            If (Me.GetCompressedFileOperationCompleted Is Nothing) Then
                Me.GetCompressedFileOperationCompleted = AddressOf Me.OnGetCompressedFileOperationCompleted
            End If
            ' Same four values as the worker data queries, under the GetCompressedFile name.
            Me.InvokeAsync("GetCompressedFile", New Object() {SecStr, ServerIP, DBName, Worker}, Me.GetCompressedFileOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetCompressedFileCompleted with the FileInfo in Results.
        ''' </summary>
        Private Sub OnGetCompressedFileOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCompressedFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCompressedFileCompleted(Me, New GetCompressedFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes no ServerIP or DBName. ToEmail, Subject, Body and DisplayName are four Strings in
        ''' a row, so their order is checked only against the signature.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://MCServices.softexsw.info/SendInstantEmail", RequestNamespace:="http://MCServices.softexsw.info/", ResponseNamespace:="http://MCServices.softexsw.info/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendInstantEmail(ByVal SecStr As String, ByVal ToEmail As String, ByVal Subject As String, ByVal Body As String, ByVal DisplayName As String) As Boolean
            ' The values go in signature order. The Boolean result is passed back unchanged.
            Dim results() As Object = Me.Invoke("SendInstantEmail", New Object() {SecStr, ToEmail, Subject, Body, DisplayName})
            ' True or False is the service's answer. A fault throws from Invoke instead.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub SendInstantEmailAsync(ByVal SecStr As String, ByVal ToEmail As String, ByVal Subject As String, ByVal Body As String, ByVal DisplayName As String)
            ' Forwards the four message strings and Nothing as the state.
            Me.SendInstantEmailAsync(SecStr, ToEmail, Subject, Body, DisplayName, Nothing)
        End Sub

        Public Overloads Sub SendInstantEmailAsync(ByVal SecStr As String, ByVal ToEmail As String, ByVal Subject As String, ByVal Body As String, ByVal DisplayName As String, ByVal userState As Object)
            If (Me.SendInstantEmailOperationCompleted Is Nothing) Then
                Me.SendInstantEmailOperationCompleted = AddressOf Me.OnSendInstantEmailOperationCompleted
            End If
            ' ToEmail, Subject, Body and DisplayName keep the signature order.
            Me.InvokeAsync("SendInstantEmail", New Object() {SecStr, ToEmail, Subject, Body, DisplayName}, Me.SendInstantEmailOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises SendInstantEmailCompleted for each finished async send.
        ''' </summary>
        Private Sub OnSendInstantEmailOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendInstantEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendInstantEmailCompleted(Me, New SendInstantEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The base class declares CancelAsync as Protected. This shadowing member makes it
        ''' callable from outside. It targets the pending call that was started with the same state
        ''' object.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Passing Nothing targets a call started through one of the short overloads, since
            ' those also used Nothing as their state.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Decides whether the endpoint counts as local, which the constructor and the Url setter
        ''' use to switch default credentials. A local endpoint needs both the host name localhost,
        ''' compared without regard to case, and a port of 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False before any parsing takes place.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' No address means not local, so neither the constructor nor the Url setter
                ' switches credentials for it.
                Return false
            End If
            ' The Uri constructor throws UriFormatException for relative or malformed text. A bad
            ' settings value therefore fails as soon as this class is constructed.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Both conditions held. For example, LOCALHOST:5000 gets here, because the
                ' comparison ignores case.
                Return true
            End If
            ' Reached for any other host, or for localhost on a port below 1024.
            Return false
        End Function
    End Class

End Namespace
