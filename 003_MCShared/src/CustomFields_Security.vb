''' <summary>
''' Answers permission checks for custom field templates, covering viewing, adding, editing,
''' deleting and reporting; each function takes no input and returns True unconditionally, so every
''' check passes.
''' </summary>
Module CustomFields_Security

    Public Function SecCustomFieldsTemplates_ViewData() As Boolean
        Return True
    End Function

    Public Function SecCustomFieldsTemplates_AddNew() As Boolean
        Return True
    End Function

    Public Function SecCustomFieldsTemplates_EditData() As Boolean
        Return True
    End Function

    Public Function SecCustomFieldsTemplates_DeleteItem() As Boolean
        Return True
    End Function

    Public Function SecCustomFieldsTemplates_ViewReports() As Boolean
        Return True
    End Function

End Module
