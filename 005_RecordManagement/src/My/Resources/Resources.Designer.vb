Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("RecordManagement.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property App_PleaseWait() As String
            Get
                Return ResourceManager.GetString("App_PleaseWait", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property BaseDateLabel() As String
            Get
                Return ResourceManager.GetString("BaseDateLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCapDispose() As String
            Get
                Return ResourceManager.GetString("ButtonCapDispose", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionAdd() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionAdd", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionCancel() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionCancel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionDelete() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionDelete", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionEdit() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionEdit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionOK() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionOK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionOpen() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionOpen", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionRemove() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionRemove", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionSave() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionSave", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionSaveAll() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionSaveAll", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonCaptionUpdate() As String
            Get
                Return ResourceManager.GetString("ButtonCaptionUpdate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Cap_Retention_Schedule() As String
            Get
                Return ResourceManager.GetString("Cap_Retention_Schedule", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CF_Name() As String
            Get
                Return ResourceManager.GetString("CF_Name", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CF_Required() As String
            Get
                Return ResourceManager.GetString("CF_Required", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CF_Type() As String
            Get
                Return ResourceManager.GetString("CF_Type", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CF_Value() As String
            Get
                Return ResourceManager.GetString("CF_Value", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Cmd_Cap_CaheckIn() As String
            Get
                Return ResourceManager.GetString("Cmd_Cap_CaheckIn", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Cmd_Cap_CheckOut() As String
            Get
                Return ResourceManager.GetString("Cmd_Cap_CheckOut", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property cmdReport_text() As String
            Get
                Return ResourceManager.GetString("cmdReport_text", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_BaseDate_Cap() As String
            Get
                Return ResourceManager.GetString("Col_BaseDate_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_CheckInDate() As String
            Get
                Return ResourceManager.GetString("Col_Cap_CheckInDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_CheckinNotes() As String
            Get
                Return ResourceManager.GetString("Col_Cap_CheckinNotes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_CheckInUser() As String
            Get
                Return ResourceManager.GetString("Col_Cap_CheckInUser", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_CheckoutBy() As String
            Get
                Return ResourceManager.GetString("Col_Cap_CheckoutBy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_CheckoutDate() As String
            Get
                Return ResourceManager.GetString("Col_Cap_CheckoutDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_CheckOutReason() As String
            Get
                Return ResourceManager.GetString("Col_Cap_CheckOutReason", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_CheckoutTo() As String
            Get
                Return ResourceManager.GetString("Col_Cap_CheckoutTo", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_DisposeDate() As String
            Get
                Return ResourceManager.GetString("Col_Cap_DisposeDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_Email() As String
            Get
                Return ResourceManager.GetString("Col_Cap_Email", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_EmailReminder() As String
            Get
                Return ResourceManager.GetString("Col_Cap_EmailReminder", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_Notes() As String
            Get
                Return ResourceManager.GetString("Col_Cap_Notes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Cap_Phone() As String
            Get
                Return ResourceManager.GetString("Col_Cap_Phone", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_CheckIn_Cap() As String
            Get
                Return ResourceManager.GetString("Col_CheckIn_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_CheckOut_Cap() As String
            Get
                Return ResourceManager.GetString("Col_CheckOut_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Date_From() As String
            Get
                Return ResourceManager.GetString("Col_Date_From", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Date_Through() As String
            Get
                Return ResourceManager.GetString("Col_Date_Through", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Desc_Cap() As String
            Get
                Return ResourceManager.GetString("Col_Desc_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_DisposeDate_Cap() As String
            Get
                Return ResourceManager.GetString("Col_DisposeDate_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Duration_Cap() As String
            Get
                Return ResourceManager.GetString("Col_Duration_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Event_Cap() As String
            Get
                Return ResourceManager.GetString("Col_Event_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Event_Cap_Event_Notes() As String
            Get
                Return ResourceManager.GetString("Col_Event_Cap_Event_Notes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_EventTime_Cap() As String
            Get
                Return ResourceManager.GetString("Col_EventTime_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Filename_Cap() As String
            Get
                Return ResourceManager.GetString("Col_Filename_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_HoldType() As String
            Get
                Return ResourceManager.GetString("Col_HoldType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_NamePath_Cap() As String
            Get
                Return ResourceManager.GetString("Col_NamePath_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Record_Series() As String
            Get
                Return ResourceManager.GetString("Col_Record_Series", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_RecordID_Cap() As String
            Get
                Return ResourceManager.GetString("Col_RecordID_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_RecSerTitle_Cap() As String
            Get
                Return ResourceManager.GetString("Col_RecSerTitle_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_User_Cap() As String
            Get
                Return ResourceManager.GetString("Col_User_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Col_Volume_Cap() As String
            Get
                Return ResourceManager.GetString("Col_Volume_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Column_Header_Condition() As String
            Get
                Return ResourceManager.GetString("Column_Header_Condition", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Column_Header_Criteria() As String
            Get
                Return ResourceManager.GetString("Column_Header_Criteria", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Column_Header_CustomField() As String
            Get
                Return ResourceManager.GetString("Column_Header_CustomField", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Column_Header_Val() As String
            Get
                Return ResourceManager.GetString("Column_Header_Val", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property EmailBody() As String
            Get
                Return ResourceManager.GetString("EmailBody", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property EmailSubject() As String
            Get
                Return ResourceManager.GetString("EmailSubject", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FiscalYear_EndDate() As String
            Get
                Return ResourceManager.GetString("FiscalYear_EndDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FiscalYear_Label() As String
            Get
                Return ResourceManager.GetString("FiscalYear_Label", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FiscalYear_StartDate() As String
            Get
                Return ResourceManager.GetString("FiscalYear_StartDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_ApproveDate() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_ApproveDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_ApprovedBy() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_ApprovedBy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_BatchDesc() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_BatchDesc", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_BatchName() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_BatchName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_BatchNo() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_BatchNo", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_BatchType() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_BatchType", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_CreatedBy() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_CreatedBy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_CreatedDate() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_CreatedDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_DisposeBy() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_DisposeBy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_DisposeNotes() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_DisposeNotes", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_EndDate() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_EndDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvBatch_Col_Cap_StartDate() As String
            Get
                Return ResourceManager.GetString("gvBatch_Col_Cap_StartDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvCORecord_Col_Cap_RecordDueDate() As String
            Get
                Return ResourceManager.GetString("gvCORecord_Col_Cap_RecordDueDate", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvRTNRight_Approve_Batch_Cap() As String
            Get
                Return ResourceManager.GetString("gvRTNRight_Approve_Batch_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvRTNRight_Check_Out_Records_Cap() As String
            Get
                Return ResourceManager.GetString("gvRTNRight_Check_Out_Records_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvRTNRight_Create_Batch_Cap() As String
            Get
                Return ResourceManager.GetString("gvRTNRight_Create_Batch_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvRTNRight_Create_Records_Cap() As String
            Get
                Return ResourceManager.GetString("gvRTNRight_Create_Records_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvRTNRight_Dispose_Batch_Cap() As String
            Get
                Return ResourceManager.GetString("gvRTNRight_Dispose_Batch_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvRTNRight_Edit_Records_Cap() As String
            Get
                Return ResourceManager.GetString("gvRTNRight_Edit_Records_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvRTNRight_User_Group_Cap() As String
            Get
                Return ResourceManager.GetString("gvRTNRight_User_Group_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property gvRTNRight_UserGroup() As String
            Get
                Return ResourceManager.GetString("gvRTNRight_UserGroup", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Approved_Batches() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Approved_Batches", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Checked_Out_Records() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Checked_Out_Records", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Circulation_Audit() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Circulation_Audit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Circulation_Settings() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Circulation_Settings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Create_Batch() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Create_Batch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Custom_Fileds() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Custom_Fileds", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Disposed_Batches() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Disposed_Batches", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Disposition_Audit() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Disposition_Audit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Fiscal_Year() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Fiscal_Year", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Hold_Types() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Hold_Types", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_New_Record() As String
            Get
                Return ResourceManager.GetString("Header_Cap_New_Record", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Open_Batches() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Open_Batches", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Record_Details() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Record_Details", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Records_Audit() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Records_Audit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Rejected_Batches() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Rejected_Batches", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Retention_Schedules() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Retention_Schedules", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Search_Records() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Search_Records", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Header_Cap_Security_Settings() As String
            Get
                Return ResourceManager.GetString("Header_Cap_Security_Settings", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Hold_Type_Name() As String
            Get
                Return ResourceManager.GetString("Hold_Type_Name", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property icon_cross() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon_cross", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Mutliple() As String
            Get
                Return ResourceManager.GetString("Mutliple", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Record_Series_ALL() As String
            Get
                Return ResourceManager.GetString("Record_Series_ALL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Record_Series_DV() As String
            Get
                Return ResourceManager.GetString("Record_Series_DV", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Record_Type_Digital() As String
            Get
                Return ResourceManager.GetString("Record_Type_Digital", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Record_Type_Physical() As String
            Get
                Return ResourceManager.GetString("Record_Type_Physical", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Records_retention() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Records-retention", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Report_BatchDetails_Cap() As String
            Get
                Return ResourceManager.GetString("Report_BatchDetails_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Footer() As String
            Get
                Return ResourceManager.GetString("Report_Footer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Header_ApprovedBatch() As String
            Get
                Return ResourceManager.GetString("Report_Header_ApprovedBatch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Header_BatchLog() As String
            Get
                Return ResourceManager.GetString("Report_Header_BatchLog", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Header_CheckOut() As String
            Get
                Return ResourceManager.GetString("Report_Header_CheckOut", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Header_CheckOutLog() As String
            Get
                Return ResourceManager.GetString("Report_Header_CheckOutLog", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Header_DisposedBatch() As String
            Get
                Return ResourceManager.GetString("Report_Header_DisposedBatch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Header_OpenBatch() As String
            Get
                Return ResourceManager.GetString("Report_Header_OpenBatch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Header_ProposedBatch() As String
            Get
                Return ResourceManager.GetString("Report_Header_ProposedBatch", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Header_RecordLog() As String
            Get
                Return ResourceManager.GetString("Report_Header_RecordLog", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Header_SearchRecords() As String
            Get
                Return ResourceManager.GetString("Report_Header_SearchRecords", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Size_Cap() As String
            Get
                Return ResourceManager.GetString("Report_Size_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Report_Total_Size_Cap() As String
            Get
                Return ResourceManager.GetString("Report_Total_Size_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Retention_AppIcon() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Retention_AppIcon", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Search_Any() As String
            Get
                Return ResourceManager.GetString("Search_Any", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_Cond_AND() As String
            Get
                Return ResourceManager.GetString("Search_Cond_AND", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_Cond_OR() As String
            Get
                Return ResourceManager.GetString("Search_Cond_OR", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_Crit_CONTAINS() As String
            Get
                Return ResourceManager.GetString("Search_Crit_CONTAINS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_Crit_Eq() As String
            Get
                Return ResourceManager.GetString("Search_Crit_Eq", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_Crit_GT() As String
            Get
                Return ResourceManager.GetString("Search_Crit_GT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_Crit_IS() As String
            Get
                Return ResourceManager.GetString("Search_Crit_IS", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_Crit_LT() As String
            Get
                Return ResourceManager.GetString("Search_Crit_LT", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_GVCF_CONDITION_Cap() As String
            Get
                Return ResourceManager.GetString("Search_GVCF_CONDITION_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_GVCF_CRITERIA_Cap() As String
            Get
                Return ResourceManager.GetString("Search_GVCF_CRITERIA_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_GVCF_INDEXNAME_Cap() As String
            Get
                Return ResourceManager.GetString("Search_GVCF_INDEXNAME_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Search_GVCF_INDEXVAL_Cap() As String
            Get
                Return ResourceManager.GetString("Search_GVCF_INDEXVAL_Cap", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SelectProfile() As String
            Get
                Return ResourceManager.GetString("SelectProfile", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Title_CreateCustomField() As String
            Get
                Return ResourceManager.GetString("Title_CreateCustomField", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Title_EditCustomField() As String
            Get
                Return ResourceManager.GetString("Title_EditCustomField", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Type_None() As String
            Get
                Return ResourceManager.GetString("Type_None", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
