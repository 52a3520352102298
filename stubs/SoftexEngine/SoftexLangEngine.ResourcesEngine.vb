' Stand-in for the maker's language engine (SoftexLangEngine): the texts that a form builds for the
' current language, kept per form, assembly, version and language for the life of the program,
' read back with GetText and put on the form's controls by Mirror.
' Only the members that the project's files call, written from those callers.
Imports SoftexEngine

Namespace SoftexLangEngine

    ''' <summary>
    ''' The texts of one form. StartBuild says whether they still have to be built for the current
    ''' language; BuildText adds one; EndBuild closes the set; GetText reads one back.
    ''' </summary>
    Partial Public Class ResourcesEngine

        ''' <summary>What a text is for. Label (= Text), Control and Common_Phrase name a control whose
        ''' Text it is; ToolTip and AccsessKey go to the control's tool tip.</summary>
        Public Enum TextType
            Field = 0
            label = 1
            Text = 1
            Control = 2
            ToolTip = 3
            AccsessKey = 4
            Initial = 5
            Properities = 6
            Message = 7
            Msgs = 8
            Planner = 9
            Common_Phrase = 10
            Form_Dataset = 11
            Mirror = 12
        End Enum

#Region "Members"
        ''' <summary>Every built set of texts: set name -> (type|key -> text).</summary>
        Private Shared ReadOnly Sets As New Dictionary(Of String, Dictionary(Of String, String))

        Private ReadOnly FormName As String
        Private ReadOnly AssemblyName As String
        Private ReadOnly Version As String
        Private Building As Dictionary(Of String, String) = Nothing
#End Region

        Public Sub New(ByVal FormName_ As String, ByVal AssemblyName_ As String, ByVal Version_ As String)
            FormName = FormName_
            AssemblyName = AssemblyName_
            Version = Version_
        End Sub

#Region "Build"
        ''' <summary>True when this form's texts for the current language are not built yet.</summary>
        Public Function StartBuild() As Boolean
            SyncLock Sets
                If Sets.ContainsKey(SetName(FormName, AssemblyName, Version)) Then Return False
            End SyncLock
            Building = New Dictionary(Of String, String)
            Return True
        End Function

        ''' <summary>Adds one text; a later text for the same key and type replaces the earlier.</summary>
        Public Sub BuildText(ByVal Key As String, ByVal Type As TextType, ByVal Text As String, ByVal ToolTip As String)
            If Building Is Nothing Then Building = New Dictionary(Of String, String)
            Building(EntryName(Key, Type)) = Text
        End Sub

        ''' <summary>Keeps the texts built since StartBuild as this form's set.</summary>
        Public Sub EndBuild()
            SyncLock Sets
                Sets(SetName(FormName, AssemblyName, Version)) = If(Building, New Dictionary(Of String, String))
            End SyncLock
            Building = Nothing
        End Sub
#End Region

#Region "Read"
        ''' <summary>The text built for a key and type, or an empty string when none was built.</summary>
        Public Function GetText(ByVal Key As String, ByVal Type As TextType) As String
            Dim Texts As Dictionary(Of String, String) = GetTexts(FormName, AssemblyName, Version)
            Dim Text As String = Nothing
            If Texts IsNot Nothing AndAlso Texts.TryGetValue(EntryName(Key, Type), Text) Then Return Text
            Return ""
        End Function

        ''' <summary>The built set of a form for the current language, Nothing when none is built.</summary>
        Friend Shared Function GetTexts(ByVal FormName_ As String, ByVal AssemblyName_ As String, ByVal Version_ As String) As Dictionary(Of String, String)
            Dim Texts As Dictionary(Of String, String) = Nothing
            SyncLock Sets
                Sets.TryGetValue(SetName(FormName_, AssemblyName_, Version_), Texts)
            End SyncLock
            Return Texts
        End Function

        Friend Shared Function EntryName(ByVal Key As String, ByVal Type As TextType) As String
            Return CInt(Type) & "|" & Key
        End Function

        Private Shared Function SetName(ByVal FormName_ As String, ByVal AssemblyName_ As String, ByVal Version_ As String) As String
            Return AssemblyName_ & "|" & Version_ & "|" & FormName_ & "|" & CInt(Softex_Library_Variables_and_Routines.Lang)
        End Function
#End Region

    End Class

End Namespace
