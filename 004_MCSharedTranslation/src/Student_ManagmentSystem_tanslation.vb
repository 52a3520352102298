Imports SoftexEngine

''' <summary>
''' Text catalogue with one Shared function per menu caption, form or report title, field label or
''' message. Each call reads Softex_Library_Variables_and_Routines.Lang afresh, so a language change
''' shows from the next call on. A string already assigned to a control keeps its old text until the
''' function is called again and the result reassigned. No function here returns Nothing: every path
''' returns a literal, or the result of Keyword_Not_Specified, which itself returns only literals.
''' </summary>
Public Class Student_ManagmentSystem_tanslation


#Region "Student_ManagmentSystem_tanslation Msgs"
    ''' <summary>
    ''' Form title for the student education-history screen. In English it is
    ''' EducationHistoryStudent_menu's caption with " Management" added at the end. In Arabic it is
    ''' that caption with one word added at the front. The French does not contain the caption's
    ''' French text at all, so a French rewording has to be made in each function separately.
    ''' </summary>
    Public Shared Function EducationHistory_frmTitle_space() As String
        ' Select Case matches Lang against the three SupportedLanguage members listed. Any other
        ' value of that enum, or any other SupportedLanguage member, falls to Case Else.
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Education History Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                ' The Arabic literal is stored in logical order like any .NET string. Whether it
                ' shows right to left depends on the control that displays it, not on anything
                ' this function does.
                Return "ادارة الخلفية التعليميه للطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                ' The French contains straight apostrophes. Inside a VB string literal they are
                ' ordinary characters and do not start a comment. Only a doubled double-quote
                ' would need escaping here.
                Return "Gestion de l'éducation histoire de l'étudiant"
            Case Else
                ' For an unlisted Lang the result is "", because Keyword_Not_Specified falls to
                ' its own Case Else for the same value.
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Title for the page that lists a parent's students. It mirrors SParentsData_title, which
    ''' names a student's parents. General_Msgs.ErrorLoadingparentstudentpage_msg repeats this
    ''' title's Arabic words inside its own literal rather than calling this function, so rewording
    ''' one leaves the other unchanged. VB matches names without regard to case, so a call written
    ''' ParentStudentPage_Title_Msg reaches this function too.
    ''' </summary>
    Public Shared Function parentstudentpage_title_msg() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Students Of Parent Data"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                ' The Arabic title starts with a space, which is part of the returned string.
                Return " ادارة بيانات ابناء ولى الامر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "les Données des élèves du parent"
            Case Else
                ' Returns "" directly, where most functions call Keyword_Not_Specified. The
                ' outcome is the same "", since that function also returns "" for any Lang outside
                ' the three listed.
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Menu caption only. The form title and report title for the same screen are
    ''' EducationHistory_parent_frmTitle_space and EducationHistory_parent_RptTitle_space, with
    ''' different wording, so a rename touches all three.
    ''' </summary>
    Public Shared Function EducationHistoryParent_menu() As String
        ' The English forms a family: EducationHistory_parent_frmTitle_space is this caption plus
        ' " Management", and EducationHistory_parent_RptTitle_space is this caption plus "
        ' Report". The French of the three is not built on one shared phrase, so a French change
        ' must be made in each function by hand.
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Education History"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                ' This Arabic caption spells its second word with a different final letter from
                ' the same word in the parent form and report titles. An exact search for one
                ' spelling therefore finds only some of the three texts.
                Return "الخلفية التعليميه لولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Études du parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Menu caption only. The matching form and report titles are EducationHistory_frmTitle_space
    ''' and EducationHistory_Student_RptTitle_space.
    ''' </summary>
    Public Shared Function EducationHistoryStudent_menu() As String
        ' Same pattern as EducationHistoryParent_menu. In English, adding " Management" gives
        ' EducationHistory_frmTitle_space and adding " Report" gives
        ' EducationHistory_Student_RptTitle_space. In Arabic the form title is this caption with a
        ' leading word, while the report title spells the second word with a different final
        ' letter.
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Education History"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "الخلفية التعليميه للطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Études de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Caption for the student contact screen, although the name has no student part.
    ''' ParentsContactInfo_Menu is its parent counterpart. PrintRptContactData_Menu's English is
    ''' this caption wrapped as "Print … Report", but it is a separate literal, so the two do not
    ''' stay in step by themselves.
    ''' </summary>
    Public Shared Function ContactInfo_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Students Contact Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "بيانات الاتصال بالطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Information de contact des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Student medical caption, paired with ParentsMedicalInfo_Menu. Keyword_MedicalData_Space and
    ''' PrintRptMedicalData_Menu carry related medical wording in their own literals. None of these
    ''' functions calls another, so each text is edited where it stands.
    ''' </summary>
    Public Shared Function StudentMedicalInfo_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Sudents Medical Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "بيانات الحالة الصحيه للطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Information de medicale des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' In English and French this differs from ParentsBasicInfo_Menu only in the subject word:
    ''' "Students"/"Parents" and "étudiants"/"Parents". PrintRptBasicData_Menu's English is this
    ''' caption wrapped in "Print … Report", stored as its own literal.
    ''' </summary>
    Public Shared Function StudentBasicInfo_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Students Basic Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "البيانات الاساسية للطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Information de base des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Parent counterpart of ContactInfo_Menu. Each of the four PrintRpt…_Menu captions in this
    ''' class names students in English, so no print caption here matches this parent wording.
    ''' </summary>
    Public Shared Function ParentsContactInfo_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parents Contact Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "بيانات الاتصال باولياء الامور"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Information de contact des Parents"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Parent counterpart of StudentMedicalInfo_Menu. The English is "Parents" followed by "Medical
    ''' Information", the same two words that Keyword_MedicalData_Space returns on its own. The two
    ''' are separate literals with no call between them.
    ''' </summary>
    Public Shared Function ParentsMedicalInfo_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parents Medical Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "البيانات الحالة الصحية لاولياء الامور"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Information de medicale des Parents"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Parent counterpart of StudentBasicInfo_Menu. In French the subject word keeps a capital P,
    ''' as in ParentsContactInfo_Menu and ParentsMedicalInfo_Menu. This matters only to code that
    ''' compares these texts case-sensitively.
    ''' </summary>
    Public Shared Function ParentsBasicInfo_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parents Basic Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "البيانات الاساسية لاولياء الامور"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Information de base des Parents"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' The shortest of the parent-data captions: it returns "Parents Data" in English, while
    ''' Parentdata_Menu, ParentsdataTitle_Menu and ParentsData_title all add "Management". VB
    ''' resolves names without regard to case, but these names also differ by letters, so each call
    ''' reaches its own function.
    ''' </summary>
    Public Shared Function ParentsData_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parents Data"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "البيانات اولياء الامور"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Données des parents"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Title of the student dimensions report. SDimensionsRecords_Menu is the caption for the
    ''' matching records, and the nested class RptStudentDimensions holds that report's date column
    ''' label. The French puts "Rapport" last, while the work-experience report titles put it first.
    ''' </summary>
    Public Shared Function RptStudentsDimensions_Title_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Dimensions Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تقرير أوزان و أطوال الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Dimensions de l'étudiant Rapport"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Form title for parent education history. Its English is EducationHistoryParent_menu plus "
    ''' Management". Its Arabic is EducationHistory_parent_RptTitle_space's Arabic with the first
    ''' word replaced; both end with the same three words.
    ''' </summary>
    Public Shared Function EducationHistory_parent_frmTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Education History Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة الخلفية التعليمية لولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Gestion de l'éducation histoire de Parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Report title for parent education history. The French begins with "Éducation Histoire" and
    ''' ends with "rapport", the same shape as EducationHistory_Student_RptTitle_space, so the two
    ''' French titles differ only in the subject phrase.
    ''' </summary>
    Public Shared Function EducationHistory_parent_RptTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Education History Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تقرير الخلفية التعليمية لولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Éducation Histoire du parent rapport"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Student education-history report title. Its English and Arabic differ from
    ''' EducationHistory_parent_RptTitle_space only in the subject words. A caller can therefore
    ''' switch between the two by subject alone without any other change to the text.
    ''' </summary>
    Public Shared Function EducationHistory_Student_RptTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Education History Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تقرير الخلفية التعليمية للطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Éducation Histoire de l'étudiant rapport"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Title shown when an existing parent is edited; parentAddEdit_add_frmTitle_space is the add
    ''' variant. In all three languages the two titles differ only in the opening verb. A form that
    ''' changes mode has to reassign its title from the other function, because a title already
    ''' assigned does not update by itself.
    ''' </summary>
    Public Shared Function parentAddEdit_Edit_frmTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Edit Parent Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تعديل بيانات ولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Modifier l'information du parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Add-mode partner of parentAddEdit_Edit_frmTitle_space. FrmMsgs.AddParentData has a similar
    ''' Arabic phrase, but its verb starts with a different first letter and its last word is
    ''' spelled differently, so the two strings never compare equal.
    ''' </summary>
    Public Shared Function parentAddEdit_add_frmTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Add Parent Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "اضافة بيانات ولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Ajouter l'information du parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Generic edit caption that names no subject in any language. Deletedata_menu is its delete
    ''' partner. The outcome messages are General_Msgs.EditData_msg and DeleteData_msg, each a
    ''' separate literal that this caption does not share.
    ''' </summary>
    Public Shared Function Editdata_menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Edit Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                ' The Arabic caption ends with a space, which is part of the returned string.
                Return "تعديل البيانات "
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Modifier l'information"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Generic delete caption. The confirmation with matching wording is
    ''' General_Msgs.SureDeleteData_msg. This function only supplies text; it performs no check and
    ''' holds no state.
    ''' </summary>
    Public Shared Function Deletedata_menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Delete Infromation"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                ' Like Editdata_menu's Arabic, this Arabic caption ends with a space that is part
                ' of the returned text. An exact comparison with an untrimmed copy of the same
                ' words must include that space.
                Return "حذف البيانات "
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Supprimer l'information"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Caption for editing an attachment. Unlike EditPhoto_menu, the name has no _menu suffix. The
    ''' success and failure texts for the same action are General_Msgs.EditAttachment_msg and
    ''' ErrorEditAttachment_msg, which this function does not call.
    ''' </summary>
    Public Shared Function EditAttachment() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Edit Attachment File"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تعديل المستند"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Modifier le fichier pièce jointe"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Delete counterpart of EditAttachment. In all three languages only the verb differs between
    ''' the two. The outcome texts with matching wording are General_Msgs.DeleteAttachment_msg and
    ''' ErrorDeleteAttachment_msg.
    ''' </summary>
    Public Shared Function DeleteAttachment() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Delete Attachment File"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "حذف المستند"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Supprimer le fichier pièce jointe"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Returns an edit title in every language. The outer class has no separate add title for a
    ''' student, unlike parentAddEdit_add_frmTitle_space for parents.
    ''' </summary>
    Public Shared Function StudentAddEdit_frmTitle_space() As String
        ' Apart from the subject, the text in each language is close to
        ' parentAddEdit_Edit_frmTitle_space. The French uses the plural "les informations" where
        ' the parent title has the singular "l'information".
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Edit Student Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تعديل بيانات الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Modifier les informations de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Title of the vaccinations management form. The menu caption is SVaccinations_Menu and the
    ''' report title is studentvaccinationsRpt_tilte. In English this title is the menu caption plus
    ''' " Management".
    ''' </summary>
    Public Shared Function Studentvaccinations_frmTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Vaccinations Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة تطعيمات الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Gestion des vaccinations d'étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Student work-experience form title. Its English is StudentWorkExperience_Menu plus "
    ''' Management". General_Msgs.ErrorLoadStudentWorkExperience_msg is the load-failure text whose
    ''' wording names this screen, kept in its own literal.
    ''' </summary>
    Public Shared Function StudentWorkExperience_frmTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Work Experience Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة خبرات العمل للطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Gestion de l'expérience de travail d'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Student photo form title. SPhotos_Menu is the caption and RptStudentPhotos_Menu the report.
    ''' Because of the trailing space noted below, the English is 26 characters long, where "Student
    ''' Photos Management" would be 25.
    ''' </summary>
    Public Shared Function StudentPhotos_frmTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                ' The English title ends with a space, which is part of the returned string.
                Return "Student Photos Management "
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة صور الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Gestion des photos d'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Parent counterpart of StudentPhotos_frmTitle_space, with the same trailing space in English.
    ''' ParentPhotos_Menu and RptParentPhotos_Menu are its caption and report. The page-load error
    ''' text, General_Msgs.ErrorPhotoManagmentPage_msg, names neither students nor parents.
    ''' </summary>
    Public Shared Function ParentPhotos_frmTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                ' The English title ends with a space, which is part of the returned string.
                Return "Parent Photos Management "
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة صور ولى الامر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Gestion des photos de parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Parent work-experience form title; its English is ParentWorkExperience_Menu plus "
    ''' Management". The French here writes "du parent" in lower case, while
    ''' ParentWorkExperience_Menu and ParentWorkExperience_rpt_title write "du Parent".
    ''' </summary>
    Public Shared Function ParentWorkExperience_frmTitle_space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Work Experience Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة خبرات العمل لولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Gestion de l'expérience de travail du parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Singular "Parent Data Management" caption; ParentsdataTitle_Menu returns the plural. The
    ''' Arabic also uses a different phrase for the subject in the two functions, so neither one's
    ''' output can be derived from the other's.
    ''' </summary>
    Public Shared Function Parentdata_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Data Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة بيانات ولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "La gestion des données de parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Singular student counterpart of Parentdata_Menu; StudentsdataTitle_Menu is the plural. In
    ''' all three languages the two student functions differ only in the subject phrase,
    ''' "Student"/"Students", "الطالب"/"الطلاب", "de l'étudiant"/"des étudiants".
    ''' </summary>
    Public Shared Function Studentdata_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Data Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة بيانات الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "La gestion des données de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Plural student caption. This class has no student counterpart to ParentsData_title, so this
    ''' function alone supplies the plural student management text.
    ''' </summary>
    Public Shared Function StudentsdataTitle_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Students Data Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة بيانات الطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "La gestion des données des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' See ParentsData_title: the English and Arabic match it, the French does not.
    ''' </summary>
    Public Shared Function ParentsdataTitle_Menu() As String
        ' The Arabic has no space between its final two words, and ParentsData_title has the same
        ' joined form. A search for those two words with a space between them matches neither
        ' function's output.
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parents Data Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة بيانات اولياءالأمور"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "La gestion des données des Parents"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Menu caption for parent work experience. ParentWorkExperience_rpt_title is this text plus "
    ''' Report" in English, and ParentWorkExperience_frmTitle_space is the form title. Each is
    ''' stored whole, so wording changes do not carry across.
    ''' </summary>
    Public Shared Function ParentWorkExperience_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Work Experience"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "خبرات عمل ولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Expérience de travail du Parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Student work-experience caption. In English, adding " Report" gives
    ''' StudentWorkExperience_rpt_title and adding " Management" gives
    ''' StudentWorkExperience_frmTitle_space. The Arabic and French are phrased separately in each
    ''' function.
    ''' </summary>
    Public Shared Function StudentWorkExperience_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Work Experience"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "خبرات عمل الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Expérience de travail de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Student work-experience report title. The French starts with "Rapport d'", putting the
    ''' report word first, unlike RptStudentsDimensions_Title_space's French, which ends with it.
    ''' </summary>
    Public Shared Function StudentWorkExperience_rpt_title() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Work Experience Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تقرير خبرات عمل الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Rapport d'expérience de travail de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Parent work-experience report title. English and French differ from
    ''' StudentWorkExperience_rpt_title only in the subject phrase: "Parent"/"du Parent" against
    ''' "Student"/"de l'étudiant".
    ''' </summary>
    Public Shared Function ParentWorkExperience_rpt_title() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Work Experience Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تقرير خبرات عمل ولى الامر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Rapport d'expérience de travail du Parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Caption for parent photos. The report caption is RptParentPhotos_Menu and the form title is
    ''' ParentPhotos_frmTitle_space. This caption has no trailing space, unlike that form title's
    ''' English.
    ''' </summary>
    Public Shared Function ParentPhotos_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Photos"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "صور ولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Photos de parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' A report caption despite the _Menu suffix: the English ends with "Report". It is the parent
    ''' twin of RptStudentPhotos_Menu, and its French names the parent with a lower-case "de
    ''' parent".
    ''' </summary>
    Public Shared Function RptParentPhotos_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Photos Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تقرير صور ولى الأمر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Rapport des photos de parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Student photo report caption, twin of RptParentPhotos_Menu. The French uses "de l'étudiant"
    ''' where the parent text has "de parent", so the two French strings differ in more than one
    ''' word.
    ''' </summary>
    Public Shared Function RptStudentPhotos_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Photos Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تقرير صور الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Rapport des photos de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Student photo caption, partner of ParentPhotos_Menu. Its English, "Student Photos", is also
    ''' the first two words of StudentPhotos_frmTitle_space and RptStudentPhotos_Menu, but each of
    ''' those is stored whole and is not built from this text.
    ''' </summary>
    Public Shared Function SPhotos_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Photos"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "صور الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Photos de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Top-level menu caption. The French includes the article "Le", so it is 7 characters against
    ''' 4 for the English "Menu"; the Arabic is a single word.
    ''' </summary>
    Public Shared Function Main_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Menu"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "القائمة"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Le menu"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Caption for the reports menu. The French "Les rapports" again carries an article.
    ''' EndOfReport and the report-title functions use their own report words and do not call this
    ''' one.
    ''' </summary>
    Public Shared Function Reports_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Reports"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "التقارير"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Les rapports"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Caption for adding several students at once. The English names students even though the
    ''' function name does not. The French capitalises "Etudiants" in the middle of the phrase,
    ''' which matters only to case-sensitive comparisons.
    ''' </summary>
    Public Shared Function addMorethanOne_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Add Multiple Students"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "اضافة اكثر من طالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Ajouter plusieurs Etudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Each Case Else in this file that calls this function runs only when Lang is none of English,
    ''' Arabic and French. This Select Case then falls to its own Case Else for that same value and
    ''' returns "". So the three "not specified" texts below come back only when this function is
    ''' called directly, and every function here returns "" for a language outside the three.
    ''' </summary>
    Public Shared Function Keyword_Not_Specified() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            ' Arabic comes first here, unlike most of the file. The order has no effect, because
            ' an enum value can match only one Case.
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                ' The Arabic "not specified" text here is written as one word with no space, while
                ' frmStudentAttendance.DateNotSpecified separates the same two words. Neither text
                ' is a substring of the other.
                Return "غيرمحدد"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                ' A plain phrase with no subject. frmStudentAttendance.DateNotSpecified puts
                ' "Date" in front of the same idea in its own literal and does not call this
                ' function.
                Return "Not Specified"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "pas specifié"
            Case Else
                ' This branch must return a literal and must not call Keyword_Not_Specified, or an
                ' unlisted Lang would recurse until the stack overflows.
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Help caption. With Lang set to French it returns "Aider", a verb, while the English returns
    ''' "Help". The three literals are independent, so changing one language leaves the others as
    ''' they are.
    ''' </summary>
    Public Shared Function Keyword_Help_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Help"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "مساعدة"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Aider"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Setup caption for printing student ID cards. Its English is PrintStudentID_Menu's text
    ''' followed by " Setup". The French rephrases the action and does not contain
    ''' PrintStudentID_Menu's French.
    ''' </summary>
    Public Shared Function Keyword_PrintStudentIDsetup_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print Student ID Setup"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "إعدادات طباعة بطاقة الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Mettre en place l'impression de la carte d'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Parent twin of Keyword_PrintStudentIDsetup_Space. The French here calls the card
    ''' "l'identification de parent", while the student text says "la carte d'étudiant", so the two
    ''' French captions are not parallel word for word.
    ''' </summary>
    Public Shared Function Keyword_PrintParentIDsetup_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print Parent ID Setup"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "إعدادات طباعة بطاقة ولى الامر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Mettre en place l'impression de l'identification de parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Menu caption for printing a student ID card. The print-failure text with matching wording is
    ''' General_Msgs.ErrorPrintingStudentID_msg. General_Msgs has no matching failure text for
    ''' printing a parent ID.
    ''' </summary>
    Public Shared Function PrintStudentID_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print Student ID"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "طباعة بطاقة الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Imprimer l'identifiant de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Parent twin of PrintStudentID_Menu, with a lower-case "menu" in its name. VB matches names
    ''' without regard to case, so a call written PrintParentID_Menu reaches this function as well.
    ''' </summary>
    Public Shared Function PrintParentID_menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print Parent ID"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "طباعة بطاقة ولى الامر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Imprimer l'identification du parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Section heading for personal details. The other headings in this group are
    ''' Keyword_GeneralData_Space, Keyword_MedicalData_Space and Keyword_OtherData_Space. In Arabic
    ''' all four are two words and start with the same first word.
    ''' </summary>
    Public Shared Function Keyword_PersonalData_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Personal Infomation"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "بيانات شخصية"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Informations personnelles"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' General section heading. Its French, "Informations générales", is plural like
    ''' Keyword_PersonalData_Space's French, while Keyword_MedicalData_Space and
    ''' Keyword_OtherData_Space use the singular.
    ''' </summary>
    Public Shared Function Keyword_GeneralData_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "General Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "بيانات عامة"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Informations générales"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Medical section heading. Its English, "Medical Information", is also the tail of
    ''' ParentsMedicalInfo_Menu's English, but the two are separate literals with no call between
    ''' them.
    ''' </summary>
    Public Shared Function Keyword_MedicalData_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Medical Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "بيانات طبية"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Information médicale"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Heading for the remaining fields. The French puts the adjective first, "Autre information",
    ''' whereas the French of the other three headings puts it after the noun.
    ''' </summary>
    Public Shared Function Keyword_OtherData_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Other Information"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "بيانات اخرى"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Autre information"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Long caption for linking a parent to a student. FrmParentInfoManager.btn_LinkRelationship is
    ''' a shorter button text, General_Msgs.RelationShipLinkedSuccessfully_msg is the success text,
    ''' and checkRSParentAndStudent_msg is a prompt naming the same pair. None of them calls this
    ''' function.
    ''' </summary>
    Public Shared Function Keyword_conjunctionRelationship_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Link the Relation Between Parent and Student"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ربط صلة قرابة ولى الامر و الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Lier la relation entre parent et étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' One-word print caption. Longer print captions such as PrintStudentID_Menu begin with the
    ''' same English and Arabic word, but each is a full literal of its own rather than this text
    ''' plus a suffix.
    ''' </summary>
    Public Shared Function Keyword_Print_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "طباعة"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Imprimer"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Search caption. The French is a lower-case infinitive, "chercher", unlike "Imprimer" and
    ''' "Aider", which the neighbouring keyword functions return with a capital.
    ''' </summary>
    Public Shared Function Keyword_search_Space() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Search"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "بحث"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "chercher"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Footer text for the end of a report. It is returned with no punctuation or surrounding
    ''' marks; any such decoration comes from the caller.
    ''' </summary>
    Public Shared Function EndOfReport() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "End Of Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "نهاية التقرير"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Fin du rapport"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Caption for editing a photo; the outcome texts with matching wording are
    ''' General_Msgs.EditPhoto_msg and ErrorEditPhoto_msg. The French starts with a lower-case
    ''' "modifier", unlike DeletePhoto_menu's "Supprimer".
    ''' </summary>
    Public Shared Function EditPhoto_menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Edit Photo"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                ' This Arabic caption ends with a space that is part of the returned text;
                ' DeletePhoto_menu's Arabic does not.
                Return "تعديل الصورة "
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "modifier la photo"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Delete twin of EditPhoto_menu. General_Msgs.SureDeltePhoto_msg holds the confirmation prompt
    ''' and DeletePhoto_msg the success text; this caption is independent of both.
    ''' </summary>
    Public Shared Function DeletePhoto_menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Delete Photo"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "حذف الصورة"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Supprimer la photo"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Plural attendance-records caption; SAttendanceRecords_Menu is the singular. In all three
    ''' languages the two differ only in the singular or plural form of the student word.
    ''' </summary>
    Public Shared Function StudentsAttendanceRecords_Menu() As String

        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Students Attendance Records"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تسجيلات حضور الطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Dossiers de présence des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Singular counterpart of StudentsAttendanceRecords_Menu. The attendance report title,
    ''' SAttendanceRpt_title, shares this name's prefix but its English is plural.
    ''' </summary>
    Public Shared Function SAttendanceRecords_Menu() As String

        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Attendance Records"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تسجيلات حضور الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Dossiers de présence d'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Attendance report title. PrintAttendanceRpt_Menu's English shares the words "Attendance
    ''' Report" with this one, but it is a separate literal and leaves out the student word.
    ''' </summary>
    Public Shared Function SAttendanceRpt_title() As String

        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Students Attendance Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تقرير حضور الطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Rapport de présence des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Caption for a student's dimension records. RptStudentsDimensions_Title_space is the report
    ''' title with matching wording, and Common_Fields.Weight_field and height_field hold the
    ''' measurement labels.
    ''' </summary>
    Public Shared Function SDimensionsRecords_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Dimensions Records"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تسجيلات اوزان واطوال الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Dossiers des dimensions de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Student vaccination caption. Its English is the first two words of
    ''' Studentvaccinations_frmTitle_space. The field labels with matching wording are
    ''' Common_Fields.VaccinationTitle_field and VaccinationDate_field.
    ''' </summary>
    Public Shared Function SVaccinations_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Vaccinations"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تطعيمات الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Vaccinations de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Title for the student attachment list. SAttachmentFiles_title is a separately named function
    ''' whose English adds " Management". The two names differ only by an "s" and an underscore, so
    ''' check which one a caller means.
    ''' </summary>
    Public Shared Function SAttachments_Files_Title() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Attachment Files"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ملفات الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Fichiers d'attachement de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Same English and Arabic as ParentsdataTitle_Menu but a different French text, so swapping
    ''' one call for the other changes only the French output.
    ''' </summary>
    Public Shared Function ParentsData_title() As String
        ' Only the third Case differs from ParentsdataTitle_Menu. With Lang set to French this
        ' returns "Gestion des données des parents", while the other returns "La gestion des
        ' données des Parents".
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parents Data Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة بيانات اولياءالأمور"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Gestion des données des parents"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Menu caption for printing the attendance report. Unlike SAttendanceRpt_title, it names no
    ''' subject in any of the three languages.
    ''' </summary>
    Public Shared Function PrintAttendanceRpt_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print Attendance Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "طباعة تقرير الحضور"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Imprimer le rapport de présence"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Vaccination report title. Unlike the other report titles here, its English keeps
    ''' "vaccinations" in lower case, which affects only case-sensitive comparisons.
    ''' </summary>
    Public Shared Function studentvaccinationsRpt_tilte() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student vaccinations Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تقرير تطعيمات الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Rapport des vaccinations de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Caption for selecting every row; DontCheckAll_Menu is its opposite. The English reads
    ''' "Select All" although the name says CheckAll.
    ''' </summary>
    Public Shared Function CheckAll_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Select All"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "تحديد الكل"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Sélectionner tout"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Opposite of CheckAll_Menu. The Arabic is CheckAll_Menu's Arabic with a negating word in
    ''' front, and the French adds the prefix "Dé" to the same verb.
    ''' </summary>
    Public Shared Function DontCheckAll_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Unselect All"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "عدم تحديد الكل"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Désélectionner tout"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Print caption for the additional-information report. Its English is
    ''' General_Msgs.StudentOtherData_Menu's English wrapped as "Print … Report", though the two
    ''' functions sit in different classes and share no code.
    ''' </summary>
    Public Shared Function PrintRptOtherData_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print Students Additional Information Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "طباعة تقرير البيانات الإضافية للطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Imprimer le rapport de l'information supplémentaire des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Print caption for the basic-information report. Its English wraps StudentBasicInfo_Menu's
    ''' English in "Print … Report", and its Arabic likewise contains StudentBasicInfo_Menu's Arabic
    ''' after the print and report words.
    ''' </summary>
    Public Shared Function PrintRptBasicData_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print Students Basic Information Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "طباعة تقرير البيانات الاساسية للطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Imprimer le rapport d'information de base des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Print caption for the contact report. Unlike PrintRptBasicData_Menu, its Arabic does not
    ''' contain the menu caption's Arabic: the last word differs from ContactInfo_Menu's Arabic.
    ''' </summary>
    Public Shared Function PrintRptContactData_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print Students Contact Information Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "طباعة تقرير بيانات الاتصال للطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Imprimer le rapport d'information de Contact des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Print caption for the medical report. Its Arabic subject phrase differs from
    ''' StudentMedicalInfo_Menu's Arabic, so this caption cannot be built from the menu caption in
    ''' that language.
    ''' </summary>
    Public Shared Function PrintRptMedicalData_Menu() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Print Students Medical Information Report"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "طباعة تقرير البيانات الطبية للطلاب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Imprimer le rapport d'information médicale des étudiants"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Management title for student attachments. Its Arabic uses the attachment word found in
    ''' EditAttachment and DeleteAttachment, while SAttachments_Files_Title's Arabic uses a
    ''' different word for files.
    ''' </summary>
    Public Shared Function SAttachmentFiles_title() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Student Attachment Files Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة مستندات الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Gestion des fichiers d'attachement de l'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Parent twin of SAttachmentFiles_title; in English and French only the subject phrase
    ''' differs. This class has no parent counterpart of SAttachments_Files_Title.
    ''' </summary>
    Public Shared Function PAttachmentFiles_title() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parent Attachment Files Management"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة مستندات ولى الامر"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Gestion des fichiers d'attachement du parent"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' Title for the page listing a student's parents, the mirror of parentstudentpage_title_msg.
    ''' General_Msgs.ErrorLoadingSparentspage_msg names the same page in its own literal, and its
    ''' Arabic is not an exact copy of this title's.
    ''' </summary>
    Public Shared Function SParentsData_title() As String
        Select Case Softex_Library_Variables_and_Routines.Lang
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                Return "Parents Of Student Data"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                Return "ادارة بيانات أولياء امور الطالب"
            Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                Return "Les données des parents d'étudiant"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
#End Region

#Region "Forms Fields"


    ''' <summary>
    ''' Nested classes sit inside Student_ManagmentSystem_tanslation, so an unqualified
    ''' Keyword_Not_Specified() call here resolves to the outer class's Shared function. Callers
    ''' reach these labels through the outer class name, as in
    ''' Student_ManagmentSystem_tanslation.frmOfficialPaperfields.addOfficialPaper_btn().
    ''' </summary>
    Public Class frmOfficialPaperfields
        ''' <summary>
        ''' Button caption for adding an attachment. The prompt with matching wording when no file
        ''' is chosen is General_Msgs.PleaseAttachmentAdd_msg, and the success text is
        ''' AttachmentAdded_msg; neither is built from this caption.
        ''' </summary>
        Public Shared Function addOfficialPaper_btn() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Add Attachment"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إضافة مستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Ajouter une pièce jointe"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Common_Fields has no IsCurrent_field, but FrmWorkExperienceInfo has one with different text
    ''' in every language. The two are not interchangeable: this one is a time-span flag, the other
    ''' a current-job flag.
    ''' </summary>
    Public Class FrmEducationalHistoryInfoFields
        ''' <summary>
        ''' The French here, "Jusqu'à présent", begins with the same word that
        ''' Common_Fields.To_field returns in French. A search for "Jusqu'à" on a form that shows
        ''' both labels therefore finds two controls.
        ''' </summary>
        Public Shared Function IsCurrent_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Is Current"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "حتى الآن"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Jusqu'à présent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

    ''' <summary>
    ''' StudentID_field and ParentID_field also exist in Common_Fields. Each class keeps its own
    ''' text, so an edit to one does not reach the other.
    ''' </summary>
    Public Class FrmParentInfoManager
        ''' <summary>
        ''' Student ID label for the parent manager form, alongside ParentID_field and
        ''' btn_LinkRelationship. The English keeps the Latin abbreviation "ID", which the Arabic
        ''' and French replace with number words.
        ''' </summary>
        Public Shared Function StudentID_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Student ID"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رقم تسلسل الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Numéro d'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' This differs from Common_Fields.ParentID_field in both Arabic and French: the Arabic
        ''' spells the last word without the hamza, and the French reads "Numéro De parent" against
        ''' "Numéro du parent".
        ''' </summary>
        Public Shared Function ParentID_field() As String
            ' General_Msgs.ErrorEditParentID_msg uses this same Arabic spelling without the hamza,
            ' so that message's wording matches this label rather than
            ' Common_Fields.ParentID_field.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Parent ID"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رقم تسلسل ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Numéro De parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Button caption for linking a parent and a student; the longer
        ''' Keyword_conjunctionRelationship_Space names both parties. The English is a verb phrase,
        ''' while the French "Relation de lien" is a noun phrase.
        ''' </summary>
        Public Shared Function btn_LinkRelationship() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Link Relationship"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "ربط صلة القرابة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Relation de lien"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    ''' <summary>
    ''' A nested class with a single function for the attendance form. The attendance field labels
    ''' themselves, MoveDate_field and MoveTime_field, are in Common_Fields instead.
    ''' </summary>
    Public Class frmStudentAttendance
        ''' <summary>
        ''' Text for a missing attendance date. It does not call Keyword_Not_Specified, even though
        ''' it expresses the same idea with "Date" in front, so rewording either one leaves the
        ''' other unchanged.
        ''' </summary>
        Public Shared Function DateNotSpecified() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Date Not Specified"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "التاريخ غير محدد"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "La Date Est Non Spécifié"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class
    ''' <summary>
    ''' Namesake of FrmEducationalHistoryInfoFields.IsCurrent_field with different text. Pick the
    ''' class that matches the form.
    ''' </summary>
    Public Class FrmWorkExperienceInfo
        ''' <summary>
        ''' Current-job label for the work-experience form. Common_Fields.FromDatework_field is the
        ''' start-date label whose wording matches this form, and
        ''' General_Msgs.PleaseSureWorkStartDate_msg is the prompt about the work start date.
        ''' </summary>
        Public Shared Function IsCurrent_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Current Job"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "الوظيفة الحالية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Emploi actuel"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class


    ''' <summary>
    ''' Two option texts for choosing what to add. AddStudentData says "only" in all three
    ''' languages, which sets it apart from FrmMsgs.AddParentData.
    ''' </summary>
    Public Class FrmMsgs

        ''' <summary>
        ''' Option text for adding parent data. The English differs from
        ''' parentAddEdit_add_frmTitle_space's English only in the last word: "Data" here,
        ''' "Information" there.
        ''' </summary>
        Public Shared Function AddParentData() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Add Parent Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إضافة بيانات ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Ajouter des données de parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Option text for adding only the student. General_Msgs.AddParentBeforeSave_msg asks the
        ''' related question about adding a parent ID before saving; it is a separate literal.
        ''' </summary>
        Public Shared Function AddStudentData() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Add Student Data Only"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    ' The Arabic ends with a space that is returned with the text; the English and
                    ' French do not.
                    Return "إضافة بيانات الطالب فقط "
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Ajouter des données de l'étudiant seulement"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Show… option labels are split between this class and Common_Fields, which holds
    ''' ShowStudentName, ShowParentName, ShowParentPhoto, ShowStudentPhoto, ShowBarcode, ShowMobile
    ''' and ShowRemarks.
    ''' </summary>
    Public Class frmPrintStudentSetting
        ''' <summary>
        ''' Option label for showing the student's class. Its Arabic joins two words with no space,
        ''' as Common_Fields.StudentClass_field's Arabic does. The French "Afficher la classe" names
        ''' no student.
        ''' </summary>
        Public Shared Function ShowStudentClass() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Student Class"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهار مرحلةالطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher la classe"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The English reads "Show Home Phone" and matches Common_Fields.HomePhone_field, even
        ''' though the function name says StudentPhone.
        ''' </summary>
        Public Shared Function ShowStudentPhone() As String
            ' General_Msgs.PleaseAddPhoneNumbershow_msg is the prompt with matching wording for
            ' this option. Its English asks for the phone number to show and does not say "Home".
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Home Phone"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهار رقم الهاتف"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher le numéro de téléphone"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Option label for showing the address; the English names no student.
        ''' General_Msgs.PleaseaddAddress_msg is the prompt whose wording asks for the address to
        ''' show.
        ''' </summary>
        Public Shared Function ShowStudentAddress() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Address"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهار العنوان"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher l'addresse"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    ''' <summary>
    ''' A nested class with one label for the add/edit parent form. That form's titles come from
    ''' parentAddEdit_add_frmTitle_space and parentAddEdit_Edit_frmTitle_space on the outer class.
    ''' </summary>
    Public Class FrmAddEditParent

        ''' <summary>
        ''' Label for the parent's relationship to the student. rptParentBasicInfo.RelativeType
        ''' labels the same kind of value on a report in different words, and
        ''' General_Msgs.PleaseSureRelativeType_msg is the prompt with matching wording when none is
        ''' chosen.
        ''' </summary>
        Public Shared Function RelationShipToStudent() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Relationship To Student"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "صلة القرابة بالطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "la relation à l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class
    ''' <summary>
    ''' Holds the date column label for the dimensions report. The weight and height labels with
    ''' matching wording are Common_Fields.Weight_field and height_field.
    ''' </summary>
    Public Class RptStudentDimensions
        ''' <summary>
        ''' Date label for a dimensions record. It is distinct from the plain
        ''' Common_Fields.Date_field; with Lang set to French this returns "Date de l'inscription"
        ''' rather than "Date".
        ''' </summary>
        Public Shared Function DateOfRecord_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Date Of Record"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تاريخ التسجيل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Date de l'inscription"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class
    ''' <summary>
    ''' Column labels. AccountID_field's Arabic text mixes the Latin letters "ID" with Arabic words
    ''' inside one string.
    ''' </summary>
    Public Class RptStudentSecurityLog

        ''' <summary>
        ''' Column label for the kind of print in the security-log report. PrintDate_field shares a
        ''' word with it in every language: "Print" in English, the last word in Arabic,
        ''' "d'imprimerie" in French.
        ''' </summary>
        Public Shared Function PrintType_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Print Type"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "نوع الطباعة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Type d'imprimerie"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Column label for when a print happened, paired with PrintType_field. Only the first word
        ''' differs between the two in English and French.
        ''' </summary>
        Public Shared Function PrintDate_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Print Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تاريخ الطباعة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Date d'imprimerie"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The French "Le numéro d'identification" is Common_Fields.IDNumber_Field's French "Numéro
        ''' d'identification" with an article in front, but the two are separate literals.
        ''' </summary>
        Public Shared Function AccountID_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Account ID"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    ' In a right-to-left display, the Unicode bidirectional rules decide where the
                    ' Latin "ID" appears next to the Arabic word, so the order on screen can
                    ' differ from the order in this literal.
                    Return "ID رقم"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Le numéro d'identification"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

    ''' <summary>
    ''' Holds one label for the parent basic-information report. ParentsBasicInfo_Menu is the menu
    ''' caption whose wording matches that report.
    ''' </summary>
    Public Class rptParentBasicInfo

        ''' <summary>
        ''' Relationship label for the report. Its Arabic joins the last two words with no space,
        ''' while FrmAddEditParent.RelationShipToStudent's Arabic separates them. The French "Type
        ''' de lien" matches neither that label nor the French in PleaseSureRelativeType_msg.
        ''' </summary>
        Public Shared Function RelativeType() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Relative Type"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "نوع صلةالقرابة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Type de lien"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

    ''' <summary>
    ''' Report labels. Description here is distinct from
    ''' Common_Fields.OfficialPaperDescription_field, which returns different text in every
    ''' language.
    ''' </summary>
    Public Class RptOfficialPaper
        ''' <summary>
        ''' Column label for the attachment itself. Its Arabic is the single attachment word also
        ''' found in EditAttachment and DeleteAttachment, while the English and French use "paper"
        ''' wording.
        ''' </summary>
        Public Shared Function PaperAttachment() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Paper Attachment"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "المستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "l'attachement papier"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Plain description column label. With Lang set to French it returns "La Description",
        ''' with an article and a capital D, while the English is just "Description".
        ''' </summary>
        Public Shared Function Description() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Description"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "الوصف"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "La Description"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class
    ''' <summary>
    ''' Labels shared across forms and reports. Several have namesakes in the form-specific classes
    ''' above with different text, so check the class as well as the function name.
    ''' </summary>
    Public Class Common_Fields
        ''' <summary>
        ''' Namesake pair with FromDate_field. This one's Arabic names the job start, while
        ''' FromDate_field's names the start of enrolment.
        ''' </summary>
        Public Shared Function FromDatework_field() As String
            ' Its English "Start Date" and French "Date de début" have no "from" word, unlike
            ' FromDate_field's English "From Date". General_Msgs.PleaseSureWorkStartDate_msg's
            ' Arabic contains this label's Arabic without its last word.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Start Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تاريخ الالتحاق بالوظيفة من"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Date de début"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Title for choosing a parent whose information is printed. Despite the generic name and
        ''' its place in Common_Fields, all three texts name a parent. Common_Fields has no student
        ''' version of this title.
        ''' </summary>
        Public Shared Function SelectFromMenu_Title() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Select Parent That You Want To Print His Information"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إختر ولي الأمر المراد طباعة بياناته"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Choisissez Parent que vous voulez imprimer Son information"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Label phrased as a question in all three languages. The Arabic uses the Arabic question
        ''' mark rather than the ASCII "?", and its first word carries a vowel mark, so an exact
        ''' search must include both characters.
        ''' </summary>
        Public Shared Function Smoker_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Smoker?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "مُدخن؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Fumeur?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Remarks label. Common_Fields.ShowRemarks and General_Msgs.PleaseAddRemarks_msg carry the
        ''' remarks word in their own literals, so changing it here does not reach them.
        ''' </summary>
        Public Shared Function Remarks_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Remarks"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "ملاحظات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Remarques"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Medical label. The Arabic is a descriptive phrase with a vowel mark on one letter, while
        ''' the English and French are two-word terms. GeneticDisease_field and
        ''' MedicienOnOngoingBasis_field are the other medical labels with matching wording.
        ''' </summary>
        Public Shared Function ChronicDisease_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Chronic Disease"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "امراض مٌكتسبة مع العمر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Maladie chronique"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Second medical label. Its English and French differ from ChronicDisease_field only in
        ''' the adjective: "Genetic"/"Chronic" and "génétique"/"chronique".
        ''' </summary>
        Public Shared Function GeneticDisease_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Genetic Disease"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "امراض وراثية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Maladie génétique"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Label for medicine taken on a regular basis. The second Arabic word carries a vowel
        ''' mark, which an exact text search has to include.
        ''' </summary>
        Public Shared Function MedicienOnOngoingBasis_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Medicine On Ongoing Basis"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "ادويه تُأخذ بستمرار"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Médecine sur une base continue"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Student name label; ParentFullName_field is its parent twin. With Lang set to French it
        ''' returns "Nom d'étudiant", with no article before the student word.
        ''' </summary>
        Public Shared Function studentFullName_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Student Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "اسم الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Nom d'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Parent name label. Its French capitalises "Du Parent", unlike studentFullName_field's
        ''' French. General_Msgs.PleaseEnterParentName_msg is the prompt whose wording matches this
        ''' field.
        ''' </summary>
        Public Shared Function ParentFullName_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Parent Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "اسم ولى الأمر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Nom Du Parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Nationality label; each language returns a single word.
        ''' </summary>
        Public Shared Function Nationality_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Nationality"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "الجنسية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Nationalité"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Gender label; Male and Female below are the value texts whose wording matches it. With
        ''' Lang set to French it returns "Le Genre", including the article.
        ''' </summary>
        Public Shared Function Gender_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Gender"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "النوع"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Le Genre"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Religion label; English and French share the word. Because of the leading space, the
        ''' French result is 9 characters long against 8 for the English.
        ''' </summary>
        Public Shared Function Religion_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Religion"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "الديانة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    ' Only the French text starts with a space, and that space is part of the
                    ' returned label.
                    Return " Religion"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Generic date label. English and French both return "Date", so the returned text cannot
        ''' tell those two languages apart; only the Arabic differs.
        ''' </summary>
        Public Shared Function Date_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "التاريخ"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Date"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' End-of-range label that pairs in wording with FromDate_field. The English "To" is two
        ''' characters, the shortest text returned by any function in Common_Fields.
        ''' </summary>
        Public Shared Function To_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "To"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إلى"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Jusqu'à"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Option label for showing the organisation's logo; the name says Setup, but the English
        ''' reads "Show Corporation Logo". General_Msgs.PleaseAddLogo_msg is the prompt whose
        ''' wording asks for the logo to show.
        ''' </summary>
        Public Shared Function CorporationLogoSetup() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Corporation Logo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهار شعار مؤسسة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher logo de l'entreprise"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Name counterpart of CorporationLogoSetup. The Arabic joins the show verb and the name
        ''' word with no space. General_Msgs.PleaseEnterCorporationName_msg asks for the name to
        ''' show.
        ''' </summary>
        Public Shared Function CorporationNameSetup() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Corporation Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهاراسم مؤسسة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher nom de l'entreprise"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Caption for adding a logo, not showing one; General_Msgs.ErrorAddingLogo_msg is the
        ''' failure text for adding. In all three languages it differs from CorporationLogoSetup
        ''' only in the verb.
        ''' </summary>
        Public Shared Function AddCorporationLogoSetup() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Add Corporation Logo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إضافة شعار مؤسسة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Ajouter logo de l'entreprise"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Option label for showing the student name. General_Msgs.PleaseAddStudentName_msg asks
        ''' for a student name, but its English lacks the "That You Want To Show" ending that
        ''' PleaseParentName_msg has.
        ''' </summary>
        Public Shared Function ShowStudentName() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Student Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهار اسم الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher le nom de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Option label for the parent name. Its Arabic joins the show verb and the name word
        ''' without a space, unlike ShowStudentName's Arabic. The prompt with matching wording is
        ''' General_Msgs.PleaseParentName_msg.
        ''' </summary>
        Public Shared Function ShowParentName() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Parent Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهاراسم ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher le nom du parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Option label for the parent photo. English and French differ from ShowStudentPhoto only
        ''' in the subject; General_Msgs.PleasePhotoAdd_msg is a photo prompt that names no subject.
        ''' </summary>
        Public Shared Function ShowParentPhoto() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Parent Photo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهار صورة ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher photo de parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Student photo option, twin of ShowParentPhoto. Each language differs from that function
        ''' only in the subject phrase, so both can be reworded together.
        ''' </summary>
        Public Shared Function ShowStudentPhoto() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Student Photo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهار صورة الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher photo de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Option for showing a barcode. General_Msgs.Barcode_msg and BarcodeType_msg hold the
        ''' barcode-type prompts. The Arabic here joins the verb and the barcode word without a
        ''' space.
        ''' </summary>
        Public Shared Function ShowBarcode() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Barcode"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهارالباركود"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher le code barre"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Option for showing a mobile number; its English adds "Number", the last word of
        ''' Mobile_field's English. General_Msgs.PleaseAddMobileShow_msg is the prompt whose wording
        ''' matches this option.
        ''' </summary>
        Public Shared Function ShowMobile() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Mobile Number"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهار رقم المحمول"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher le numéro de portable"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Option for showing remarks. The Arabic joins the verb and the noun without a space, and
        ''' the French uses "des remarques" where Remarks_field says "Remarques".
        ''' </summary>
        Public Shared Function ShowRemarks() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Show Remarks"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إظهارالملاحظات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Afficher des remarques"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Button caption. Because of the leading space, the English is 10 characters long, one
        ''' more than "Add Photo". General_Msgs.AddPhoto_msg and ErrorAddPhoto_msg are the outcome
        ''' texts with matching wording.
        ''' </summary>
        Public Shared Function btnAddPhoto() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    ' The English label starts with a space, which is returned as part of the
                    ' text. The Arabic and French do not.
                    Return " Add Photo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إضافة صورة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Ajouter une photo"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' National ID label. The English ends with the abbreviation "No.", full stop included,
        ''' while General_Msgs.PleaseEnterNationalID_msg spells out "Number".
        ''' </summary>
        Public Shared Function NationalID_Field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "NationalID No."
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رقم بطاقةالهوية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Numéro d'identification nationale"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Generic ID number label, with IDType_Field as its type companion. The Arabic "رقم بطاقة"
        ''' is also the start of NationalID_Field's Arabic, so a prefix search for this text matches
        ''' both.
        ''' </summary>
        Public Shared Function IDNumber_Field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "ID Number"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رقم بطاقة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Numéro d'identification"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' ID type label. The French "Type d'identification" and IDNumber_Field's "Numéro
        ''' d'identification" end with the same word.
        ''' </summary>
        Public Shared Function IDType_Field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "ID Type"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "نوع البطاقة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Type d'identification"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Birthplace label. Its French, "Lieu de naissance", is not the phrase in
        ''' General_Msgs.PleaseCityOfBirth_msg's French, "Ville de naissance".
        ''' </summary>
        Public Shared Function CityOfBirth_Field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "City Of Birth"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "محل الميلاد"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Lieu de naissance"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Birth date label. The Arabic joins its two words without a space.
        ''' General_Msgs.PleaseSuredateOfBirth_msg is the check prompt with matching wording, and
        ''' its Arabic uses a different first word for the date.
        ''' </summary>
        Public Shared Function DateOfBirth_Field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Date Of Birth"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "سنةالميلاد"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Date de naissance"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Mobile label. In English and Arabic, Common_Fields.ShowMobile is this text with the show
        ''' verb in front. General_Msgs.PleaseAddMobile_msg is the entry prompt.
        ''' </summary>
        Public Shared Function Mobile_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Mobile Number"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رقم المحمول"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Numéro de portable"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Home phone label. Only the English says "Home"; the Arabic and French are a plain
        ''' phone-number phrase, the same phrase frmPrintStudentSetting.ShowStudentPhone's Arabic
        ''' ends with.
        ''' </summary>
        Public Shared Function HomePhone_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Home Phone"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رقم الهاتف"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Numéro de téléphone"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Personal email label; WebAccessEmail_field is a separate label for the web-access email.
        ''' The Arabic is the general term for email, with no word for "personal".
        ''' </summary>
        Public Shared Function PersonlEmail_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Personal Email"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "البريد الالكترونى"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Email personnel"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Label for the web-access email. General_Msgs.webaccessEmailAlreadyExist_msg and
        ''' PleaseAddWebAccessEmail_msg repeat this term in their own literals, so they do not
        ''' change when this label does.
        ''' </summary>
        Public Shared Function WebAccessEmail_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Web Access Email"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "بريد الويب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Web l'accès e-mail"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Password label for the web-access account; the English is just "Password".
        ''' ConfirmPasword is the repeat-entry label, and General_Msgs.PleaseAddPassword_msg is the
        ''' prompt for an empty field.
        ''' </summary>
        Public Shared Function webAccessEmailPassword_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Password"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "كلمة المرور"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Mot de passe"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Confirmation label. Its Arabic is webAccessEmailPassword_field's Arabic with a confirm
        ''' word in front. General_Msgs.PleaseSurePassword_msg is the text whose wording reports a
        ''' wrong password.
        ''' </summary>
        Public Shared Function ConfirmPasword() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Confirm Password"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تأكيد كلمة المرور"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Confirmez le mot de passe"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Question-form label; because of the leading space, the English is 18 characters long.
        ''' The Arabic has a space before its Arabic question mark, while the French puts "?"
        ''' directly after "Web".
        ''' </summary>
        Public Shared Function AllowWebAccess_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    ' The English text starts with a space, which is part of the returned label.
                    Return " Allow Web Access?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "يُسمح بأستخدام الويب ؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Permet l'utilisation du Web?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Namesake of FrmParentInfoManager.ParentID_field, which carries slightly different Arabic
        ''' and French text. Keep both in mind when rewording.
        ''' </summary>
        Public Shared Function ParentID_field() As String
            ' General_Msgs.AddParentBeforeSave_msg and ParentIDNotFound_msg refer to a parent ID
            ' in their own words. Their Arabic reuses the serial word of this label without
            ' copying the label itself.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Parent ID"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رقم تسلسل ولى الأمر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Numéro du parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Same text in all three languages as FrmParentInfoManager.StudentID_field, but kept as a
        ''' separate function.
        ''' </summary>
        Public Shared Function StudentID_field() As String
            ' The French "Numéro d'étudiant" opens with the number word that NationalID_Field's
            ' French also opens with, so a French search for that word finds both labels.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Student ID"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رقم تسلسل الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Numéro d'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Serial label. Its two Arabic words are also the start of both StudentID_field and
        ''' ParentID_field's Arabic labels, so a prefix search for this text finds those too.
        ''' </summary>
        Public Shared Function Serial_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Serial"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رقم تسلسل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "sériel"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Address label. The French starts in lower case, "adresse".
        ''' frmPrintStudentSetting.ShowStudentAddress is the show option whose wording matches this
        ''' field.
        ''' </summary>
        Public Shared Function address_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Address"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "العنوان"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "adresse"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Weight label for dimension records. The French "poids" is lower case, while
        ''' height_field's French "Hauteur" is capitalised. General_Msgs.PleaseAddWeight_msg is the
        ''' prompt with matching wording.
        ''' </summary>
        Public Shared Function Weight_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Weight"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "الوزن"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "poids"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Height label, paired with Weight_field. General_Msgs.PleaseAddHeight_msg's French also
        ''' uses "hauteur", so the label and the prompt agree in French.
        ''' </summary>
        Public Shared Function height_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Height"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "الطول"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Hauteur"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Value text for one gender option, next to Gender_field. Each language returns different
        ''' text, so comparing a selected value with this result gives a different answer for each
        ''' Lang.
        ''' </summary>
        Public Shared Function Male() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Male"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "ذكر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Mâle"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Counterpart of Male. With Lang set to French it returns "Femelle"; the Arabic is a
        ''' single word, as in Male.
        ''' </summary>
        Public Shared Function Female() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Female"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "انثى"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Femelle"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Text for an "all" choice. VB ignores case in names, so a call written
        ''' Common_Fields.All() reaches this function. Each language returns a single word.
        ''' </summary>
        Public Shared Function all() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "All"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "الكل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Tout"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Sports label. The Arabic is a two-word phrase with a vowel mark on its second word, and
        ''' the French "Activités sportives" is longer than the English.
        ''' </summary>
        Public Shared Function Sports_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Sports"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "رياضة تُمارس"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Activités sportives"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Hobbies label, the companion of Sports_field by subject. The French "loisirs" is lower
        ''' case.
        ''' </summary>
        Public Shared Function Hobbies_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Hobbies"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "هوايات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "loisirs"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Class label. The English is just "Class", while the French "Classe de l'étudiant" names
        ''' the student. General_Msgs.Studentclass_msg's Arabic repeats this label's joined Arabic
        ''' after its please word.
        ''' </summary>
        Public Shared Function StudentClass_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Class"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "المرحلةالتعليمية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Classe de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Attendance date label; the English reads "Attendance Date".
        ''' General_Msgs.SureMoveDate_msg is the check prompt whose wording names this date.
        ''' </summary>
        Public Shared Function MoveDate_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Attendance Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تاريخ الحضور"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Date de présence"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Attendance time label, partner of MoveDate_field. In each language only the date or time
        ''' word differs between the two.
        ''' </summary>
        Public Shared Function MoveTime_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Attendance Time"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "وقت الحضور"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Temps de présence"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' User label. The Arabic has a vowel mark on one letter, and the French "utilisateur" is
        ''' lower case. Createdby_field is a separate label for whoever entered the data.
        ''' </summary>
        Public Shared Function user_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "User"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "المُستخدم"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "utilisateur"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Label for the person who entered the data; the English reads "Data Entry". Like
        ''' user_field's Arabic, its Arabic starts with a vowel-marked word.
        ''' </summary>
        Public Shared Function Createdby_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Data Entry"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "مُدخل البيانات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Saisie des données"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Photo label. English and French both return "Photo", so, as with Date_field, the text
        ''' alone does not tell those two languages apart. PhotoTitle_field and PhotoYear_field are
        ''' the other photo labels.
        ''' </summary>
        Public Shared Function Photo_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Photo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "الصورة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Photo"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Certificate title label. In every language it differs from EducationType_field only in
        ''' its first word: "Title"/"Type", "Titre"/"Type", and the name/type word in Arabic.
        ''' </summary>
        Public Shared Function EducationName_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Title of Educational Certificate"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "اسم الشهادةالتعليمية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Titre du certificat d'études"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Certificate type label. General_Msgs.EnterTypeOfEducation_msg is the selection prompt
        ''' with matching wording; its Arabic contains this label's joined certificate word without
        ''' the type word.
        ''' </summary>
        Public Shared Function EducationType_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Type of Educational Certificate"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "نوع الشهادةالتعليمية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Type du certificat d'études"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Grade label; with Lang set to French it returns "Qualité". No other function in this
        ''' class calls this one.
        ''' </summary>
        Public Shared Function grade_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Grade"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "التقديرالعام"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Qualité"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' See FromDatework_field. The Arabic texts differ between the two, so they are not
        ''' interchangeable.
        ''' </summary>
        Public Shared Function FromDate_field() As String
            ' To_field is the end label that pairs with this one in English, "From Date" and "To".
            ' Common_Fields.AttandanceSDate_field's Arabic is close to this one's but is not the
            ' same text.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "From Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تاريخ الالتحاق من"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Partir à la date"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Expected graduation label. The English says "Date" although the name says Year.
        ''' General_Msgs.DateOfGradSure_msg is the graduation-date check message whose wording
        ''' matches.
        ''' </summary>
        Public Shared Function ExpectedGraduationYear_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Date Expected for Graduation"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "التاريخ التخرج المتوقع"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Date prévu pour Graduation"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Institution label covering school, university or corporation. The slashes are literal
        ''' characters. The English and Arabic have no spaces around them, while the French puts a
        ''' space on each side.
        ''' </summary>
        Public Shared Function SchoolName_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "School/University/Corporation Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "اسم المدرسة/الجامعة/المؤسسة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Nom D'école / université / corporation"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Photo title label. General_Msgs.PleasePhotoTitleAdd_msg's English and French contain
        ''' this label's words, but its Arabic does not copy this label's Arabic.
        ''' </summary>
        Public Shared Function PhotoTitle_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Photo Title"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "عنوان الصورة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Titre de la photo"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Year label for a photo; the English is just "Year". General_Msgs.PleasePhotoYeaRAdd_msg
        ''' states in words the limits on the value entered under this label.
        ''' </summary>
        Public Shared Function PhotoYear_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Year"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "السنة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "L'année"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Label for the school currently attended. The Arabic has two consecutive spaces before
        ''' its last word, and both are returned as they are.
        ''' </summary>
        Public Shared Function CurrentSchoolOrUniversity_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    ' The English text starts with a space, which is part of the returned label.
                    Return " Current school or university"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "المدرسة أو الجامعة المُلتحق بها  حالياً"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "École ou université en cours"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Attendance start label. The Arabic ends with a space that is part of the returned text.
        ''' General_Msgs.PleaseSchoolAttendanceStartDate_msg is the check prompt with matching
        ''' wording.
        ''' </summary>
        Public Shared Function AttandanceSDate_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Attendance Start Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تاريخ الاتحاق من "
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Date de la fréquentation commencer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Question label asking whether the person attended this school before. The English and
        ''' French end with an ASCII question mark; the Arabic ends with an Arabic question mark
        ''' followed by a space.
        ''' </summary>
        Public Shared Function OurSchoolAttendance_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Did you attend our school before?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم الالتحاق بمدرستنا من قبل؟ "
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Avez-vous assisté à notre école avant?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Vaccine name label. The English has "name" in lower case and the French is all lower
        ''' case. Two prompts, General_Msgs.PleaseAddVaccinetitle_msg and VaccineTitle_msg, ask for
        ''' this value in their own wording.
        ''' </summary>
        Public Shared Function VaccinationTitle_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Vaccination name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "اسم التطعيم"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "nom de vaccination"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Vaccination date label. In each language it shares the vaccination word with
        ''' VaccinationTitle_field.
        ''' </summary>
        Public Shared Function VaccinationDate_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Vaccination Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تاريخ التطعيم"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Date de vaccination"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Employer name label. General_Msgs.CompanyName_msg's English ends with this label's
        ''' English, "Company Name", as a separate literal.
        ''' </summary>
        Public Shared Function CompanyName_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Company Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "اسم الشركة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Nom de la compagnie"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Job title label. The Arabic carries vowel marks on two letters, while
        ''' General_Msgs.JobTitle_msg's Arabic spells the same words without them, so the two do not
        ''' match exactly.
        ''' </summary>
        Public Shared Function JobTitle_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Job Title"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "المُسمىَ الوظيفى"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Titre de l'emploi"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Work phone label, distinct from HomePhone_field and Mobile_field. No prompt in
        ''' General_Msgs names a work phone.
        ''' </summary>
        Public Shared Function WorkPhone_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Work Phone"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "هاتف العمل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Téléphone de travail"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Label for the duties of a job. No validation prompt in General_Msgs names this field in
        ''' its wording.
        ''' </summary>
        Public Shared Function JobResponsibilities_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Job Responsibilities"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "مسؤليات الوظيفه"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Responsabilités professionnelles"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' See RptOfficialPaper.Description, a separate label with different wording.
        ''' </summary>
        Public Shared Function OfficialPaperDescription_field() As String
            ' Because of the leading space, the English is 23 characters long.
            ' OfficialPaperTitle_field is the companion title label.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    ' The English text starts with a space, which is part of the returned label.
                    Return " Attachment Description"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "وصف المستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Description de l'attachement"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Attachment title label. General_Msgs.PleaseAddAttachmenttitle_msg's Arabic contains this
        ''' label's Arabic after its please word, and its English contains "Attachment Title".
        ''' </summary>
        Public Shared Function OfficialPaperTitle_field() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Attachment Title"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "اسم المستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Nom de l'attachement"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

#End Region

#Region "General Msgs"
    ''' <summary>
    ''' DeleteStudentData_msg, ErrorDeleteStudent_msg, ErrorAddNewStudent_msg,
    ''' AddNewStudent_title_msg, ErrordeleteSwithoutDeleteP_msg and the
    ''' ErrorLoading…/ErrorPhotoManagmentPage_msg functions return "" directly for an unlisted Lang.
    ''' The rest call Keyword_Not_Specified, which yields the same "" in that case, so callers see
    ''' no difference.
    ''' </summary>
    Public Class General_Msgs
        ''' <summary>
        ''' Success text after a student is deleted; unlike the generic DeleteData_msg, every
        ''' language names the student. SureDeleteStudentData_msg is the confirmation with matching
        ''' wording.
        ''' </summary>
        Public Shared Function DeleteStudentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Student Data Deleted Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم حذف بيانات الطالب بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Les données de l'étudiant supprimé avec succès"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' A prompt for the print reason, distinct from Printreason_msg, whose wording is shorter
        ''' in every language.
        ''' </summary>
        Public Shared Function Keyword_PrintReason_Space() As String
            ' Although it sits in General_Msgs, its name follows the outer class's Keyword_…_Space
            ' pattern, so callers reach it as General_Msgs.Keyword_PrintReason_Space, not on the
            ' outer class.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Reason of Print"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء إدخال سبب الطباعة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît entrer la raison de l'impression"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Failure text for deleting a student. The English starts "Error while Trying" with a
        ''' lower-case "while", unlike the "Error While" of the generic error texts further down.
        ''' </summary>
        Public Shared Function ErrorDeleteStudent_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error while Trying To Delete Student"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة حذف الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de supprimer l'étudiant"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Failure text for adding a student row. The Arabic has two spaces between its third and
        ''' fourth words, and both are returned as they are.
        ''' </summary>
        Public Shared Function ErrorAddNewStudent_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error while Trying To Add New Student Data To Table"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة  اضافة طالب جديد للجدول"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur durant la tentative d'ajout de données des nouveaux étudiants à la table"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Add-student title kept in General_Msgs rather than beside StudentAddEdit_frmTitle_space
        ''' on the outer class.
        ''' </summary>
        Public Shared Function AddNewStudent_title_msg() As String
            ' The English ends with a space, so it is 21 characters long; the Arabic and French
            ' have no trailing space.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Add New Student Data "
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "إضافة طالب جديد"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Ajouter un nouvel étudiant"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Failure text for the page titled by parentstudentpage_title_msg.
        ''' ErrorLoadingStudentparentpage_msg is the mirror for a student's parent page, and the two
        ''' names differ only in word order.
        ''' </summary>
        Public Shared Function ErrorLoadingparentstudentpage_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error while trying to Load Parent's Students Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة ادارة بيانات ابناء ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors du chargement Etudiants du parent page"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Generic page-load failure that names no page; the specific ErrorLoading… and ErrorLoad…
        ''' messages in this class name their page.
        ''' </summary>
        Public Shared Function ErrorLoadingpage_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error while trying to Load Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de charger la page"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Failure text for the parents management page. The French calls it "Parents Directoire
        ''' Page", the same ending used by the two student and parent page errors after it.
        ''' </summary>
        Public Shared Function ErrorLoadingparentspage_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error while Trying To Load Parents Management Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة ادارة بيانات اولياء الامور"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur durant la tentative de chargement Parents Directoire Page"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Failure text for filling a table; the English has two spaces between "Loading" and
        ''' "Data". ErrorLoadData_msg is a separate message about loading required data, with its
        ''' own wording.
        ''' </summary>
        Public Shared Function ErrorLoadingData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error while Loading  Data in the Table"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل البيانات فى الجدول"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors du chargement de données dans le Table"
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Failure text for the page titled by SParentsData_title. The English has a lower-case
        ''' "load", while ErrorLoadingparentspage_msg has "Load".
        ''' </summary>
        Public Shared Function ErrorLoadingSparentspage_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error while trying to load Student's Parents Management Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة ادارة بيانات اولياء الامور الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur durant la tentative de chargement Parents de l'étudiant Directoire Page"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Failure text for a student's parent page. The English has two spaces after "Loading",
        ''' and the French ends with the same "Directoire Page" phrase as the other parent-page
        ''' errors.
        ''' </summary>
        Public Shared Function ErrorLoadingStudentparentpage_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error while Loading  student's Parent Management Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة ادارة بيانات ولى امر الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur durant la tentative de chargement Parent de l'étudiant Directoire Page"
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Failure text for loading the photo management page. It names neither students nor
        ''' parents in any language.
        ''' </summary>
        Public Shared Function ErrorPhotoManagmentPage_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error while Loading Photos Management Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة ادارة الصور"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de charger la page de Photos"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Refusal text for deleting a student who still has a parent. The English has " ," before
        ''' "Please" and ends with a space; the Arabic uses a Latin comma after its first clause.
        ''' </summary>
        Public Shared Function ErrordeleteSwithoutDeleteP_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "It Is Not Allowed To Delete This Student Before Deleting His Parent ,Please Delete Parent Data First "
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "لا يمكن حذف هذا الطالب قبل حذف بيانات ولى امره, برجاء حذف بيانات ولى الامر اولاً"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Il est interdit de supprimer cette Étudiant Avant de supprimer son parent, S'il vous plaît Supprimer Parent données Première"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Generic edit success text. EditParentData_msg and EditStudentData_msg are the
        ''' subject-specific versions, and ErrorEdtData_msg is the failure text.
        ''' </summary>
        Public Shared Function EditData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Data Edited Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم تعديل البيانات بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Données éditées avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Success text for editing an attachment, counterpart of ErrorEditAttachment_msg. The
        ''' outer class's EditAttachment caption shares this name's stem but is a separate function.
        ''' </summary>
        Public Shared Function EditAttachment_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Attachment Edited Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم تعديل المستند بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Attachement modifié avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Attachment delete success text. With Lang set to French it returns "Attachement supprimé
        ''' avec succès", which starts with the same word as EditAttachment_msg's French.
        ''' </summary>
        Public Shared Function DeleteAttachment_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Attachment Deleted Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم حذف المستند بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Attachement supprimé avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Generic delete success text. The confirmation with matching wording is
        ''' SureDeleteData_msg, and DeleteStudentData_msg is the student-specific success text.
        ''' </summary>
        Public Shared Function DeleteData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Data Deleted Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم حذف البيانات بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Données supprimées avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Generic delete failure. Its French opens "Erreur lors de la tentative", phrased
        ''' differently from ErrorsaveData_msg's "Erreur en essayant".
        ''' </summary>
        Public Shared Function ErrorDeleteData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Deleting Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة حذف البيانات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors de la tentative de suppression des données"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Generic save failure; DataSaved_msg is the success text with matching wording.
        ''' </summary>
        Public Shared Function ErrorsaveData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Saving Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة حفظ البيانات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de sauvegarder les données"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Generic edit failure. The subject-specific forms are ErrorEditStudentData_msg and
        ''' ErrorEditParentData_msg.
        ''' </summary>
        Public Shared Function ErrorEdtData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Editing Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تعديل البيانات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de modifier les données"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Generic add failure. ErrorAddingStudentData_msg and ErrorAddingParentData_msg name their
        ''' subject, and DataAdded_msg is the success text.
        ''' </summary>
        Public Shared Function ErrorAddData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Adding Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة اضافة البيانات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant d'ajouter des données"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Attachment delete failure. In English it differs from ErrorEditAttachment_msg and
        ''' ErroraddAttachment_msg only in the verb.
        ''' </summary>
        Public Shared Function ErrorDeleteAttachment_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Deleting The Attachment File"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة حذف المستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de supprimer du fichier attaché"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Attachment edit failure, partner of EditAttachment_msg. Its Arabic differs from
        ''' ErrorDeleteAttachment_msg's only in the verb.
        ''' </summary>
        Public Shared Function ErrorEditAttachment_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Editing The Attachment File"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تعديل المستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de modifier le fichier attaché"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Attachment add failure. AttachmentAdded_msg is the success text and
        ''' AttachmentAlreadyExist_msg a separate text for a duplicate file.
        ''' </summary>
        Public Shared Function ErroraddAttachment_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Adding The Attachment File"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة اضافة المستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant d'ajouter du fichier attaché"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Prompt asking for a row to be chosen before deleting. It names no subject in any
        ''' language.
        ''' </summary>
        Public Shared Function SelectRowtodelete_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Select Row To Delete"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء اختيار صف لحذفه"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît sélectionnez une rangée pour le supprimer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt asking for students to be chosen first, plural in all three languages;
        ''' ChooseStudent_msg is the singular prompt.
        ''' </summary>
        Public Shared Function SelectStudent_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Select Students First"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء اختيار الطلاب اولا"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît sélectionnez les étudiants d'abord"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Confirmation question before a generic delete. SureDeleteStudentData_msg and
        ''' SureDeltePhoto_msg are the subject-specific versions.
        ''' </summary>
        Public Shared Function SureDeleteData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Are You Sure You Want To Delete Data?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "هل تريد تأكيد حذف البيانات؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Êtes-vous sûr que vous voulez supprimer des données?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Student-specific delete confirmation; the English has "student" in lower case.
        ''' DeleteStudentData_msg is the success text with matching wording.
        ''' </summary>
        Public Shared Function SureDeleteStudentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Are You Sure You Want To Delete student Data?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "هل تريد تأكيد حذف بيانات الطالب؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Êtes-vous sûr que vous voulez supprimer des données de l'étudiant?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Parent save success text. ParentDataSavedWithQuestion_msg adds a question about saving
        ''' another parent.
        ''' </summary>
        Public Shared Function ParentDataSaved_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    ' The English text starts with a space, which is part of the returned message.
                    Return " Parent Data Saved Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم حفظ بيانات ولى الامر بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Les données de Parent sauvé avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Parent save text that ends in a question in all three languages. The English also has a
        ''' space before its comma.
        ''' </summary>
        Public Shared Function ParentDataSavedWithQuestion_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    ' The English text starts with a space. The French case in this function also
                    ' carries a no-break space.
                    Return " Parent Data Saved , Do You Want To Save a New Parent?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    ' The Arabic has a space before the Latin comma and none after it, the same as
                    ' StudentDataSavedWithQuestion_msg's Arabic.
                    Return "تم حفظ بيانات ولى الامر ,هل تريد اضافة بيانات ولى امر جديد؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    ' ChrW(160) is U+00A0, the no-break space. It follows an ordinary space, so
                    ' the French text holds two space characters between "sauver" and "le". Any
                    ' code that compares this message, or searches it for text, has to include
                    ' that character.
                    Return "Les données de parent sauvé, Voulez-vous sauver " & ChrW(160) & "le nouveau parent?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Student twin of ParentDataSavedWithQuestion_msg. Its French has no no-break space; of
        ''' the two, only the parent message contains ChrW(160).
        ''' </summary>
        Public Shared Function StudentDataSavedWithQuestion_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    ' The English text starts with a space, which is part of the returned message.
                    Return " Student Data Saved , Do You Want To Save Another Student?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم حفظ بيانات الطالب ,هل تريد اضافة بيانات طالب جديد؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Les données de Étudiant Sauvegardé, Voulez-vous sauver nouvel étudiant?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Parent add failure. Its English differs from ErrorAddingStudentData_msg only in the
        ''' subject word.
        ''' </summary>
        Public Shared Function ErrorAddingParentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Adding Parent Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة اضافة بيانات ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant d'ajouter des données de parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt to review the parent–student relationship. Its Arabic shares its closing
        ''' relationship words with Keyword_conjunctionRelationship_Space's Arabic.
        ''' </summary>
        Public Shared Function checkRSParentAndStudent_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Check The Relationship Between Parent And Student"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء مراجعة صلة قرابة ولى الامر و الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Vérifiez la relation entre le parent et Étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Student add failure. ErrorAddNewStudent_msg is a second, longer student-add failure text
        ''' that mentions the table.
        ''' </summary>
        Public Shared Function ErrorAddingStudentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Adding Student Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة اضافة بيانات الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors de d'ajouter des données de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Student edit failure; EditStudentData_msg is the success counterpart. The French opens
        ''' "Erreur Tout en essayant", the same opening as ErrorEditParentID_msg and
        ''' ErrorEditPhoto_msg.
        ''' </summary>
        Public Shared Function ErrorEditStudentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Editing Student Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تعديل بيانات الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur Tout en essayant de modifier les données de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Parent edit failure. Its French uses "lors de la tentative de modification", worded
        ''' differently from the student version.
        ''' </summary>
        Public Shared Function ErrorEditParentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Editing Parent Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تعديل بيانات ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors de la tentative de modification des données de parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Failure text for loading the edit-parent page, whose title is
        ''' parentAddEdit_Edit_frmTitle_space. ErrorLoadaddParentPage_msg is the add-page version.
        ''' </summary>
        Public Shared Function ErrorLoadEditParentPage_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Edit Parent Data Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة تعديل بيانات ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "erreur en essayant d' charger les données de modification de parent Page"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Duplicate-data text with no subject. AttachmentAlreadyExist_msg, PhotoAlreadyExist_msg,
        ''' RelationShipAlreadyExist_msg and webaccessEmailAlreadyExist_msg are the subject-specific
        ''' duplicate texts.
        ''' </summary>
        Public Shared Function DataAlreadyExist_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "These Data Already Exist"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "هذه البيانات موجودة بالفعل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Ces données existent déjà"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Duplicate attachment text. The Arabic joins its first two words without a space.
        ''' </summary>
        Public Shared Function AttachmentAlreadyExist_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "This Attachment File Already Exist"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "هذاالملف موجودة بالفعل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Ce fichier d'attachement existe déjà"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Duplicate web-email text that also asks for another address. The Arabic uses a Latin
        ''' comma with no space after it.
        ''' </summary>
        Public Shared Function webaccessEmailAlreadyExist_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Web Access Email Already Exists, please Enter Another Web Access Email"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "بريد الويب موجودة بالفعل,ابرجاء اختيار بريد ويب آخر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Web un accès e-mail existe déjà, s'il vous plaît entrer un autre accès Web Email"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Success text after a relationship is linked, the result of the action named by
        ''' FrmParentInfoManager.btn_LinkRelationship. ErrorLinkingRS_msg is the failure text.
        ''' </summary>
        Public Shared Function RelationShipLinkedSuccessfully_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Relationship Has Been Linked Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم ربط صلة القرابة بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Il a été lié à la parenté avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Duplicate relationship text; with Lang set to French it returns "Parenté existent déjà".
        ''' </summary>
        Public Shared Function RelationShipAlreadyExist_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Relationship Already Exists"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "صلة القرابة موجودة بالفعل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Parenté existent déjà"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Link failure text that asks for the ID numbers to be checked. The Arabic ends with a
        ''' space, and the English has no space after its comma.
        ''' </summary>
        Public Shared Function ErrorLinkingRS_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Linking Relationship,Please Be sure Of The ID Numbers"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة ربط القرابة,برجاء التأكد من ارقام التسلسل "
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors de la liaison relation, S'il vous plaît Assurez-vous que les numéros d'identification"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Photo add success. ErrorAddPhoto_msg is the failure text and PhotoAlreadyExist_msg the
        ''' duplicate text.
        ''' </summary>
        Public Shared Function AddPhoto_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Photo Added Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم اضافة الصورة بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Photo ajoutée avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Photo edit success; ErrorEditPhoto_msg is the failure text. Its name shares only the
        ''' stem with the outer class's EditPhoto_menu.
        ''' </summary>
        Public Shared Function EditPhoto_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Photo Edited Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم تعديل الصورة بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Photo éditée avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Failure text for loading required data. ErrorLoadingData_msg is a separate text about a
        ''' table, and the two names differ only by "ing".
        ''' </summary>
        Public Shared Function ErrorLoadData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Required Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل البيانات المطلوبه"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors du chargement de données requises"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Failure text for loading the parent data page. Its Arabic joins the page word and the
        ''' data word without a space.
        ''' </summary>
        Public Shared Function ErrorLoadParentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Parent Data Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحةبيانات ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors de la tentative de chargement de la page de données de parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Failure text for loading the add-parent page, titled by
        ''' parentAddEdit_add_frmTitle_space. The Arabic has a double space before the parent words.
        ''' </summary>
        Public Shared Function ErrorLoadaddParentPage_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Add Parent Data Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة اضافة بيانات  ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant d' charger la page ajout de données de parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Failure text for loading the vaccinations page, which is titled by
        ''' Studentvaccinations_frmTitle_space.
        ''' </summary>
        Public Shared Function ErrorLoadStudentVaccinations_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Student Vaccinations Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة تطعيمات الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors du chargement de la page de Vaccinations de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Work-experience load failure with no subject. The French ends with two spaces that are
        ''' part of the returned text. ErrorLoadStudentWorkExperience_msg is the student version.
        ''' </summary>
        Public Shared Function ErrorLoadWorkExperience_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Work Experience Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة خبرات العمل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de charger la page de l'expérience de travail  "
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Student work-experience load failure. The English has two spaces after "Loading".
        ''' </summary>
        Public Shared Function ErrorLoadStudentWorkExperience_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading  Student Work Experience Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة خبرات العمل للطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de charger la page de l'expérience de travail de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Education-history load failure. The English and Arabic name no subject, but the French
        ''' names the student.
        ''' </summary>
        Public Shared Function ErrorLoadEducationHistory_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Education History Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة الخلفية التعليمية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur Lorsque vous essayez de charger la page de l'histoire de l'éducation de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Load failure for the student education-history management page, titled by
        ''' EducationHistory_frmTitle_space. All three languages name the student.
        ''' </summary>
        Public Shared Function ErrorLoadSEducationHistory_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Student Education History Information Management Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة ادارة بيانات الخلفية التعليمية للطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur Lorsque vous essayez de charger la page de la gestion de l'histoire de l'éducation de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Attachment page load failure naming neither students nor parents. SAttachmentFiles_title
        ''' and PAttachmentFiles_title are the page titles with matching wording.
        ''' </summary>
        Public Shared Function ErrorLoadAttachments_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Attachment Files Page"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل صفحة الملفات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors du chargement de la page Pièces jointes"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Failure text for loading a single attachment file, distinct from
        ''' ErrorLoadAttachments_msg, which concerns the page.
        ''' </summary>
        Public Shared Function ErrorLoadAttachmentfile_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Loading Attachment File"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تحميل المستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur En essayant d' charger le fichier de la pièce jointe"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Despite the "Load" in its name, all three texts report a failure while adding records.
        ''' addRecords_msg is the success text with matching wording.
        ''' </summary>
        Public Shared Function ErrorLoadNewRecords_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Adding New Records"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة اضافة تسجيلات"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur lors de la tentative d'ajout de nouveaux enregistrements"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Photo add failure, the counterpart of AddPhoto_msg.
        ''' </summary>
        Public Shared Function ErrorAddPhoto_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Adding Photo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة اضافة الصورة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur En essayant d'ajouter photo"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Failure text for editing a parent ID. The English writes "ParentID" as one word, unlike
        ''' the "Parent ID" labels.
        ''' </summary>
        Public Shared Function ErrorEditParentID_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Editing ParentID"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تعديل رقم تسلسل ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur Tout en essayant de modifier l'identifiant du parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Photo edit failure. ErrorDeletePhoto_msg and ErrorAddPhoto_msg are the other photo
        ''' failure texts.
        ''' </summary>
        Public Shared Function ErrorEditPhoto_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Editing Photo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة تعديل الصورة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur Tout en essayant de modifier la photo"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Duplicate photo text, the photo counterpart of AttachmentAlreadyExist_msg.
        ''' </summary>
        Public Shared Function PhotoAlreadyExist_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Photo Already Exists"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "هذه الصورة موجودة بالفعل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "La photo existe déjà"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Confirmation before deleting a photo. DeletePhoto_msg is the success text and
        ''' ErrorDeletePhoto_msg the failure text.
        ''' </summary>
        Public Shared Function SureDeltePhoto_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Are You Sure You Want To Delete Photo?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "هل تريد تأكيد حذف الصورة؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Êtes-vous sûr que vous voulez supprimer photo?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Photo delete success; with Lang set to French it returns "Photo Supprimé avec succès".
        ''' </summary>
        Public Shared Function DeletePhoto_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Photo Deleted Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم حذف الصورة بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Photo Supprimé avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Success text after several records are added, the counterpart of ErrorLoadNewRecords_msg
        ''' by wording.
        ''' </summary>
        Public Shared Function addRecords_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Records Added Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم اضافة التسجيلات بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Enregistrements ajoutés avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Photo delete failure. Its French opens with the same words as ErrorDeleteStudent_msg's
        ''' French, "Erreur en essayant de supprimer".
        ''' </summary>
        Public Shared Function ErrorDeletePhoto_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Deleting Photo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة حذف الصورة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant de supprimer la photo"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Logo add failure, tied in wording to Common_Fields.AddCorporationLogoSetup.
        ''' </summary>
        Public Shared Function ErrorAddingLogo_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Adding Logo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة اضافة شعار"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur en essayant d'ajouter le logo"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Print failure for a student ID card. The Arabic ends with a space that is returned with
        ''' the text.
        ''' </summary>
        Public Shared Function ErrorPrintingStudentID_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Error While Printing This Student ID"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "خطأ اثناء محاولة طباعة البطاقة الخاصة بهذا الطالب "
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Erreur Tout en essayant d'imprimer identifiant de cet étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for the mobile number to show, tied by wording to Common_Fields.ShowMobile;
        ''' PleaseAddMobile_msg is the plain entry prompt. The Arabic joins "please" and "enter"
        ''' without a space, as many of the Please… prompts here do.
        ''' </summary>
        Public Shared Function PleaseAddMobileShow_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Mobile Number That You Want To Show"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال رقم المحمول المطلوب اظهارة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le numéro de portable que vous voulez montrer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for an emergency contact number. No label in Common_Fields names an emergency
        ''' contact.
        ''' </summary>
        Public Shared Function PleaseAddEmergencyContact_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Emergency contact Number"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال رقم للطوارىء"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez secours Numéro de contact"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for the remarks to show, tied by wording to Common_Fields.ShowRemarks.
        ''' </summary>
        Public Shared Function PleaseAddRemarks_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Remarks That You Want To Show"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال الملاحظات المطلوب إظهارها"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez les Remarques que vous voulez montrer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for the phone number to show, tied by wording to
        ''' frmPrintStudentSetting.ShowStudentPhone. PleaseAddPhoneNumber_msg is the plain entry
        ''' prompt.
        ''' </summary>
        Public Shared Function PleaseAddPhoneNumbershow_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Phone Number That You Want To Show"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال رقم الهاتف المطلوب إظهاره"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le numéro de téléphone que vous voulez Montrer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for the parent name to show, tied by wording to Common_Fields.ShowParentName.
        ''' PleaseEnterParentName_msg is the plain entry prompt.
        ''' </summary>
        Public Shared Function PleaseParentName_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Parent Name That You Want To Show"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال اسم الاب المطلوب إظهاره"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le nom du parent que vous voulez Montrer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Plain prompt for a parent name, without the "That You Want To Show" ending of
        ''' PleaseParentName_msg.
        ''' </summary>
        Public Shared Function PleaseEnterParentName_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Parent Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال اسم ولى الامر"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le nom du parent"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for the national ID. The English writes "NationalID" as one word, as
        ''' Common_Fields.NationalID_Field does.
        ''' </summary>
        Public Shared Function PleaseEnterNationalID_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter NationalID Number"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال رقم بطاقة الهوية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le numéro d'identification nationale"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Despite the Error prefix, all three texts ask for a phone number to make contact through
        ''' rather than report a failure.
        ''' </summary>
        Public Shared Function ErrorPhoneNoconnection_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Phone Number To Connect Through"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال رقم هاتف للتواصل من خلاله"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le numéro de téléphone de se connecter via"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for the address to show, tied by wording to
        ''' frmPrintStudentSetting.ShowStudentAddress.
        ''' </summary>
        Public Shared Function PleaseaddAddress_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Address That You Want To Show"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال العنوان المطلوب إظهاره"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez votre adresse que vous voulez Montrer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Plain prompt for a student name. This class has no "to show" variant of it for students.
        ''' </summary>
        Public Shared Function PleaseAddStudentName_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Student Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال اسم الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "il vous plaît Entrez Nom de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for the student's weight, tied to Common_Fields.Weight_field. PleaseAddHeight_msg
        ''' is its twin; the two differ in the measured word and, in French, its article.
        ''' </summary>
        Public Shared Function PleaseAddWeight_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Student Weight"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال وزن الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le poids de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Height twin of PleaseAddWeight_msg, tied to Common_Fields.height_field.
        ''' </summary>
        Public Shared Function PleaseAddHeight_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Student Height"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال طول الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez la hauteur de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Prompt for the birthplace. Its Arabic ends with Common_Fields.CityOfBirth_Field's
        ''' Arabic.
        ''' </summary>
        Public Shared Function PleaseCityOfBirth_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter City Of Birth"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال محل الميلاد"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez Ville de naissance"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Plain mobile prompt, without the "That You Want To Show" ending of
        ''' PleaseAddMobileShow_msg.
        ''' </summary>
        Public Shared Function PleaseAddMobile_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Mobile Number"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال رقم المحمول"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le numéro de portable"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Plain phone prompt. ErrorPhoneNoconnection_msg and PleaseAddPhoneNumbershow_msg are
        ''' longer phone prompts.
        ''' </summary>
        Public Shared Function PleaseAddPhoneNumber_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Phone Number"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال رقم الهاتف"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le numéro de téléphone"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for the web-access email, tied to Common_Fields.WebAccessEmail_field.
        ''' </summary>
        Public Shared Function PleaseAddWebAccessEmail_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Web Access Email"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال بريد الويب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez Accès Web Email"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Password prompt, tied to Common_Fields.webAccessEmailPassword_field.
        ''' PleaseSurePassword_msg is the text for a wrong password.
        ''' </summary>
        Public Shared Function PleaseAddPassword_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Password"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال كلمة المرور"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît entrer le mot de passe"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt to check the birth date. It does not say what is wrong with the date, unlike
        ''' PleaseenterDatecorrectly_msg.
        ''' </summary>
        Public Shared Function PleaseSuredateOfBirth_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Make sure Of The Date Of Birth"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءالتأكد من تاريخ الميلاد"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Assurez-vous de la date de naissance"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt when no relationship type is chosen. The English and the French each contain a
        ''' double space.
        ''' </summary>
        Public Shared Function PleaseSureRelativeType_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Make sure  That The RelativeType Is Selected"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءالتأكد من تحديد صلة القرابة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Assurez-vous que le type  de relatif est sélectionné"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt to check a work start date, tied by wording to Common_Fields.FromDatework_field.
        ''' </summary>
        Public Shared Function PleaseSureWorkStartDate_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Make sure Of Work Start Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءالتأكد من تاريخ الالتحاق بالوظيفة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Assurez-vous de Date de début du travail"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' All three texts say the rejected date lies in the future. Use a different message for
        ''' any other kind of date error.
        ''' </summary>
        Public Shared Function PleaseenterDatecorrectly_msg() As String
            ' The English has no comma between its two clauses, while the Arabic separates them
            ' with a Latin comma with no spaces around it.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter The Date Correctly As The Date Entered Is a Date In Future"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال التاريخ الصحيح,حيث ان التاريخ المُدخل هو تاريخ فى المستقبل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît entrez la date Correctement Comme la date entrée est une date à l'avenir"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Wrong-password text. The English has a space before its comma and none after.
        ''' ConfirmPasword is the label whose wording names the field it refers to.
        ''' </summary>
        Public Shared Function PleaseSurePassword_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    ' The English text starts with a space, which is part of the returned message.
                    Return " Password Is Not Correct ,Please Make sure Of The Password"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "كلمة المرور غير صحيحة ,برجاءالتأكد من كلمة المرور"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Mot de passe est incorrect, Faites S'il vous plaît que le mot de passe"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt to check the school attendance start date, tied by wording to
        ''' Common_Fields.AttandanceSDate_field.
        ''' </summary>
        Public Shared Function PleaseSchoolAttendanceStartDate_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Make sure Of School Attendance Start Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءالتأكد من تاريخ الالتحاق بالمدرسة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Assurez-vous de Date de début de fréquenter l'école"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Generic date check with no subject. The English has two spaces between "Of" and "The".
        ''' </summary>
        Public Shared Function Pleasesureofdate_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Make sure Of  The Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءالتأكد من التاريخ"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Assurez-vous de la date"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Near twin of VaccineTitle_msg. See the note there before merging or rewording either
        ''' one.
        ''' </summary>
        Public Shared Function PleaseAddVaccinetitle_msg() As String
            ' The Arabic joins "please" and "enter" with no space, which is one of the places
            ' where its output differs from VaccineTitle_msg's Arabic.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Vaccine Title"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال اسم التطعيم"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le nom du vaccin"

                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for an attachment title, tied to Common_Fields.OfficialPaperTitle_field.
        ''' PleaseAttachmentAdd_msg is the prompt for the file itself.
        ''' </summary>
        Public Shared Function PleaseAddAttachmenttitle_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Attachment Title"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءادخال اسم المستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le titre de l'attachement"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Generic date confirmation. The English has two spaces between "The" and "Date".
        ''' </summary>
        Public Shared Function ConfirmDate_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Confirm The  Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء تأكيد التاريخ"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Confirmez la date"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Generic save success. ErrorsaveData_msg is its failure counterpart and
        ''' ParentDataSaved_msg the parent version.
        ''' </summary>
        Public Shared Function DataSaved_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Data Saved Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم حفظ البيانات بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Les données sauvées avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Generic add success. DataAddedOtherData_msg extends the same words with a question about
        ''' adding more.
        ''' </summary>
        Public Shared Function DataAdded_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Data Added Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم اضافة البيانات بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Les données ajoutées avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Near twin of StudentAttendanceData_msg. See the note there.
        ''' </summary>
        Public Shared Function DataAddedOtherData_msg() As String
            ' The English has no space after its comma, while StudentAttendanceData_msg's English
            ' has a space on both sides of it.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Data Added Successfully,Do You Want To Add Other Data?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم اضافة البيانات بنجاح ,هل تري اضافة بيانات اخرى؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Données Ajouté avec succès, voulez-vous ajouter d'autres données?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Attachment add success; ErroraddAttachment_msg is the failure text.
        ''' </summary>
        Public Shared Function AttachmentAdded_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Attachment Added Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم اضافة المستند بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Attachement ajouté avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Parent edit success, the counterpart of ErrorEditParentData_msg.
        ''' </summary>
        Public Shared Function EditParentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Parent Data Edited Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم تعديل بيانات ولى الامر بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Les données de parent modifié avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Student edit success. In English it differs from EditParentData_msg only in the subject
        ''' word.
        ''' </summary>
        Public Shared Function EditStudentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Student Data Edited Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم تعديل بيانات الطالب بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Les données de l'étudiant modifié avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Student add success. StudentDataSavedWithQuestion_msg is the variant that asks about
        ''' adding another student.
        ''' </summary>
        Public Shared Function addStudentData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Student Data Added Successfully"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم اضافة بيانات الطالب بنجاح"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Les données de l'étudiant ajouté avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function PleaseAttachmentAdd_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Add An Attachment File"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءاضافةالمستند"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît ajouter un fichier de la pièce jointe"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English text quotes 'isCurrent', and the Arabic text quotes the same words that
        ''' FrmEducationalHistoryInfoFields.IsCurrent_field returns in Arabic. If that label's
        ''' wording changes, this message has to change with it.
        ''' </summary>
        Public Shared Function DateOfGradSure_msg() As String
            ' Only the English text spells the flag as 'isCurrent'. The French wording does not
            ' match the French IsCurrent_field label, so search by language when renaming.
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Make Sure Of The Graduation Date , If you Haven't Graduated Yet Please put Sign In Front Of'isCurrent'"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "‘برجاء التحقق من تاريخ التخرج و إذا ام تتخرج بعد برجاء وضع علامة امام ,‘حتى الآن’"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît assurer de la date d'obtention du diplôme, si vous avez pas Diplômé Pourtant S'il vous plaît mettre signe sur 'est en cours'"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function PleasePhotoAdd_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Add Photo"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءاضافة صورة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Ajouter une photo"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function PleasePhotoTitleAdd_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Photo Title"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءاضافةعنوان صورة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez Titre de la photo"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The three texts state the same limits on the year: not 0 and not a future year. Keep
        ''' them matching each other.
        ''' </summary>
        Public Shared Function PleasePhotoYeaRAdd_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Photo Year Correctly As The Year Value Can't be 0 Or Future Year"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء إدخال السنة صحيحة حيث ان السنة لا يمكن ان تساوى 0 أو ترمز للمستقبل"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez l'année de photo Correctement Comme la valeur de l'année ne peut pas être 0 ou Future Année"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function PleaseAddLogo_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter The Logo That You Want To Show"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءاضافة الشعار المطلوب اظهارة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le logo que vous voulez montrer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function PleaseEnterCorporationName_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter The Corporation Name That You Want To Show"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءاضافة اسم المؤسسة المطلوب اظهارها"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le nom de la société que vous voulez Montrer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Barcode_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Choose Barcode Type That You Want To Show"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءاضافة نوع الباركودالمطلوب اظهارة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Choisir le type de code à barres que vous voulez Montrer"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function BarcodeType_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "select Barcode Type "
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "اختر نوع الباركود"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "sélectionnez le type de code-barres"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Shorter counterpart of General_Msgs.Keyword_PrintReason_Space. The two return different
        ''' text.
        ''' </summary>
        Public Shared Function Printreason_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Print Reason"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءإدخال سبب الطباعة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez Raison de l'impression"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Studentclass_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter Student Class"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءإدخال المرحلةالتعليمية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez la classe de l'étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function EnterTypeOfEducation_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Select Type Of Education"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءاختيار الشهادةالتعليمية"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît sélectionner le type de l'éducation"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function ChooseStudent_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Choose A Student"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاءاختيار الطالب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît choisir un étudiant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The wording is close to DataAddedOtherData_msg but not identical in any language. The
        ''' two are separate strings.
        ''' </summary>
        Public Shared Function StudentAttendanceData_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Data Added Successfully , Do You Want To Add Any Other Data?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "تم اضافة البيانات بنجاح،هل تريد اضافة بيانات اخرى؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Données Ajouté avec succès, Voulez-vous ajouter d'autres données?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function AddParentBeforeSave_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Do You Want To Add Parent ID Before Save?"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "هل تريد اضافه تسلسل ولى الامر قبل الحفظ؟"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Êtes-vous le souhaitez ajouter Parent identifiant Avant Sauver?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The French text is the same as PleaseAddVaccinetitle_msg. The English and Arabic differ
        ''' slightly, so the two functions give different output in those languages.
        ''' </summary>
        Public Shared Function VaccineTitle_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter The Vaccine Title"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء إدخال اسم التطعيم"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le nom du vaccin"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function CompanyName_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter The Company Name"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء إدخال اسم الشركة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Entrez le nom de la compagnie"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function JobTitle_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Enter The Job Title"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء إدخال المسمى الوظيفى"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît entrer le titre d'emploi"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' All three texts tell the user that entering 0 adds new data. If that rule changes, all
        ''' three must be edited together.
        ''' </summary>
        Public Shared Function ParentIDNotFound_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Parent ID Not Found,Please Make Sure Of The ID You Entered Or Press 0 To Add New Data"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "لم يتم العثور على رقم تسلسل ولى الامر , برجاء التأكد من الرقم أو  ادخال 0 لإضافة بيانات جديدة"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "L'identifiant de parent est introuvable, S'il vous plaît assurez-vous de l'ID que vous avez entré ou appuyez sur 0 pour ajouter de nouvelles données"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function PleaseCheckFather_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                ' Arabic is listed first, as in Keyword_Not_Specified. This has no effect on which
                ' text is returned.
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء اختيار صلة قرابة اخرى حيث ان هذا الطالب له بيانات اب مدخله مسبقا"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "please Select The Relative Type As This Student Has Entered Father Information Before"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît sélectionner le type relatif Comme cet étudiant est entré Père Informations Avant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function PleaseCheckMother_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                ' Same Case order as PleaseCheckFather_msg. Each enum value still matches one
                ' branch only.
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء اختيار صلة قرابة اخرى حيث ان هذا الطالب له بيانات ام مدخله مسبقا"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "please Select The Relative Type As This Student Has Entered Mother Information Before"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "s'il vous plaît sélectionner le type relatif Comme cet étudiant est entré mère Informations Avant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' This is a menu caption, yet it sits in General_Msgs, so it is reached as
        ''' General_Msgs.StudentOtherData_Menu rather than beside the other _Menu functions on the
        ''' outer class.
        ''' </summary>
        Public Shared Function StudentOtherData_Menu() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Students Additional Information"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "البيانات الإضافية للطلاب"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "Informations supplémentaires des étudiants"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function SureMoveDate_msg() As String
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.English
                    Return "Please Make Sure Of Attendance Date"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.Arabic
                    Return "برجاء التأكد من تاريخ الحضور"
                Case Softex_Library_Variables_and_Routines.SupportedLanguage.French
                    Return "S'il vous plaît Assurez-vous que de la fréquentation date"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class
#End Region


    End Class
