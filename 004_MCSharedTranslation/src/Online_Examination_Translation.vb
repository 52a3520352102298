''' <summary>
''' Shared catalogue of the texts shown on the online exam and survey screens. Each function reads
''' SoftexEngine.Lang when it is called and builds a new string, so a caption fetched before a
''' language switch stays in the old language until it is fetched again. Lang 0 selects Arabic and 1
''' selects English. No other value has its own text.
''' </summary>
Public Class Online_Examination_Translation
    ''' <summary>
    ''' Returns the "not specified" word for languages 0 and 1, and the empty string for any other
    ''' language. The label functions call it only from their Case Else, which runs when Lang is
    ''' neither 0 nor 1. On that path it reaches the empty string, as long as Lang has not changed
    ''' between the two reads.
    ''' </summary>
    Public Shared Function Keyword_Not_Specified() As String
        Select Case SoftexEngine.Lang
            Case 0 : Return "غيرمحدد"
            Case 1 : Return "Not Specified"
            ' The empty Case Else leaves the Select, so the Return "" below is the result for
            ' every other language. Without that Return the function would end with Nothing as its
            ' value.
            Case Else 'NOTHING
        End Select
        Return ""
    End Function
    ''' <summary>
    ''' Every label function in this file follows this pattern: English for 1, Arabic for 0,
    ''' otherwise Keyword_Not_Specified. The order of the Case lines does not matter because the
    ''' values are distinct constants.
    ''' </summary>
    Public Shared Function Keyword_Help_Space() As String
        ' Example: with Lang = 1 the first arm matches and "Help" is returned without calling
        ' Keyword_Not_Specified. With Lang = 2 neither arm matches, so Case Else calls it, it
        ' reads 2 again, and the empty string becomes this caption.
        Select Case SoftexEngine.Lang
            Case 1 : Return "Help"
            Case 0 : Return "مساعدة"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Every report in this file shares this single closing-line text, because none of the report
    ''' classes below defines its own end-of-report wording. A change here therefore shows up on
    ''' every report that asks for it.
    ''' </summary>
    Public Shared Function Keyword_EndOfReport_Space() As String
        Select Case SoftexEngine.Lang
            Case 1 : Return "End Of Report"
            Case 0 : Return "نهاية التقرير"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function
    ''' <summary>
    ''' A plain "Date" label with no qualifier. RptExam_Headers.ExamDate_Field and
    ''' GeneralFields.ServerNow_Field carry more specific date wording, so use this one only where
    ''' the kind of date needs no naming.
    ''' </summary>
    Public Shared Function Date_Space() As String
        Select Case SoftexEngine.Lang
            Case 1 : Return "Date"
            Case 0 : Return "التاريخ"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Worded as a prompt to choose a status. RptExamCategories.catStatus_Field holds the bare
    ''' "Category Status" header for the same idea, so a form prompt and a report column can be
    ''' changed apart from each other.
    ''' </summary>
    Public Shared Function ChooseCatStatus_Space() As String
        Select Case SoftexEngine.Lang
            Case 1 : Return "Choose Category Status"
            Case 0 : Return "اختيار حالة التقسيم"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Groups report column headers and report titles by report. The nesting only qualifies the
    ''' names. The inner classes can call Keyword_Not_Specified unqualified because it is a Shared
    ''' member of the enclosing class.
    ''' </summary>
    Public Class OnlineExamination_Reports
        ''' <summary>
        ''' Column headers for the exam report. For an unknown language each header is the empty
        ''' string.
        ''' </summary>
        Public Class RptExam_Headers
            ''' <summary>
            ''' The English arm returns "Exam Date". This header and the general Date_Space label
            ''' are separate functions with no shared text, so editing one leaves the other as it
            ''' is.
            ''' </summary>
            Public Shared Function ExamDate_Field() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Date"
                    Case 0 : Return "تاريخ الاستبيان"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Column header for the kind of category. The code does not link it to
            ''' ChooseCatStatus_Space or catStatus_Field, which name the category status instead of
            ''' its type.
            ''' </summary>
            Public Shared Function CategoryType_Field() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Category Type"
                    Case 0 : Return "نوع التقسيم"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The English arm is the short word "Mobile", while the Arabic arm spells out a mobile
            ''' number. The home phone header is a separate function,
            ''' Frm_UserAnswerRecords.HomePhone_Field.
            ''' </summary>
            Public Shared Function ClientMobile_Field() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Mobile"
                    Case 0 : Return "رقم المحمول"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        Public Class RptExamAreas_Setup
            ''' <summary>
            ''' Although the member name points at an id, both arms return a title text. Its English
            ''' equals GeneralFields.ExamName_field, but the Arabic texts differ, so for Arabic
            ''' users the two are not interchangeable.
            ''' </summary>
            Public Shared Function ExamID_field() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Title"
                    Case 0 : Return "الإختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        Public Class RptExamCategories
            ''' <summary>
            ''' The bare column header for the status. Its prompt form, ChooseCatStatus_Space at the
            ''' top of the file, adds the verb "Choose", so the report header and the form prompt
            ''' never return the same text.
            ''' </summary>
            Public Shared Function catStatus_Field() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Category Status"
                    Case 0 : Return "حالة التقسيم"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Report titles, kept apart from the column headers so that a report can ask for its title
        ''' and its headers separately.
        ''' </summary>
        Public Class Rptx_Titles
            ''' <summary>
            ''' Report title for the categories list. Frms_Titles.MainCategory1_title uses longer
            ''' wording in both languages, so a report and a form about categories do not share a
            ''' title unless both functions are changed.
            ''' </summary>
            Public Shared Function RptCategoriesMain_Title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exams Categories"
                    Case 0 : Return "تقسيمات اللإختبارات"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The longest report title. It names both the customers' surveys and the exam, and a
            ''' wording change here touches only the callers of this one function.
            ''' </summary>
            Public Shared Function RptExamHeader_Title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Customers surveys Data For Exam"
                    Case 0 : Return "بيانات استبيانات العملاءاللإختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The short title "Exam Areas". The form-side Frms_Titles.AreaSetupBase_title adds
            ''' "Management", and its Arabic text adds the same word, so report and form headings
            ''' for areas always differ.
            ''' </summary>
            Public Shared Function RptAreaSetupBase_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Areas"
                    Case 0 : Return "مجالات الإختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class

    End Class
    ''' <summary>
    ''' Texts for the forms: per-form field labels, button captions, menu captions, message box
    ''' texts and window titles. Several members here share a name with a member of GeneralFields or
    ''' of another form but return different wording. The class qualifier in the call decides which
    ''' text appears.
    ''' </summary>
    Public Class OnlineExamination_Forms
        ''' <summary>
        ''' Labels for the add/edit question form. Its members read Lang the same way as the rest of
        ''' the file and fall back through the enclosing class's Keyword_Not_Specified for an
        ''' unknown language.
        ''' </summary>
        Public Class Frm_AddEditQuestion
            ''' <summary>
            ''' Frm_ExamQuestion.AreaName_field and GeneralFields.AreaName_field have the same name,
            ''' and all three return different texts.
            ''' </summary>
            Public Shared Function AreaName_field() As String
                ' Worded as the area a question belongs to. GeneralFields.AreaName_field gives the
                ' plain "Area Name", and Frm_ExamQuestion.AreaName_field gives a search caption,
                ' so the class qualifier picks one of three texts.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Question Of Area"
                    Case 0 : Return "السؤال يتبع لمجال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Not interchangeable with GeneralFields.ExamName_field, which has a different caption
            ''' and is declared without a return type.
            ''' </summary>
            Public Shared Function ExamName_field() As String
                ' Both arms describe the exam that the question follows (English "Exam Question").
                ' The caption therefore reads as a link from the question to its exam, not as the
                ' exam's own name.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Question"
                    Case 0 : Return "السؤال يتبع لإختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Captions for the search boxes of the question list. Both start with a "search by"
        ''' wording, unlike the same-named members elsewhere.
        ''' </summary>
        Public Class Frm_ExamQuestion
            ''' <summary>
            ''' Example: Lang = 0 returns the Arabic search-by-area-name text and Lang = 1 returns
            ''' "Search By Area Name". Any other value reaches Case Else and ends in an empty
            ''' caption through Keyword_Not_Specified.
            ''' </summary>
            Public Shared Function AreaName_field() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Search By Area Name"
                    Case 0 : Return "بحث بإسم المجال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Search counterpart of GeneralFields.QuestionType_Field. Both name the question type,
            ''' but only this one adds the search wording, so a search box needs this member and not
            ''' the general label.
            ''' </summary>
            Public Shared Function QuestionType_field() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Search By Question Type"
                    Case 0 : Return "بحث بنوع السؤال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Labels for the answer records screen. Its two members cover a home phone number, which
        ''' GeneralFields does not supply, and an account code whose wording differs from the
        ''' GeneralFields one.
        ''' </summary>
        Public Class Frm_UserAnswerRecords
            ''' <summary>
            ''' The English arm says "Home Phone", while the Arabic arm is the general word for a
            ''' phone number. The mobile number header is RptExam_Headers.ClientMobile_Field.
            ''' </summary>
            Public Shared Function HomePhone_Field() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Home Phone"
                    Case 0 : Return "رقم الهاتف"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The wording differs from GeneralFields.AccountID_Field_space, so the label a caller
            ''' gets depends on which class it names.
            ''' </summary>
            Public Shared Function AccountID_Field() As String
                ' Example: with Lang = 1 this yields "Client Code", while
                ' GeneralFields.AccountID_Field_space yields "Account ID" for the same Lang value.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Client Code"
                    Case 0 : Return "كود العميل"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Labels for the add/edit exam form. Its single member words the category as the exam's
        ''' category.
        ''' </summary>
        Public Class Frm_AddEditExam
            ''' <summary>
            ''' English "Exam Category" names the category an exam is filed under.
            ''' GeneralFields.CategoryName_Field returns "Category Name" instead, so the two
            ''' captions differ in both languages.
            ''' </summary>
            Public Shared Function CatgoryName_Field() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Category"
                    Case 0 : Return "تقسيم الاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Button captions. An unknown language yields the empty caption, either through
        ''' Keyword_Not_Specified or directly as in Accept_Continue.
        ''' </summary>
        Public Class OnlineExamination_Btn
            ''' <summary>
            ''' Differs from EditPhoto_btn only in the verb. The choice between them rests with the
            ''' caller, since nothing in this class knows whether a photo is already present.
            ''' </summary>
            Public Shared Function AddPhoto_btn() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Add Photo"
                    Case 0 : Return "إضافة صورة"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Example: Lang = 0 gives the Arabic edit-photo caption and Lang = 1 gives "Edit
            ''' Photo". Lang = 5 falls to Case Else and ends in an empty caption.
            ''' </summary>
            Public Shared Function EditPhoto_btn() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Photo"
                    Case 0 : Return "تعديل صورة"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Next_btn and Previous_btn share no state. Each call simply maps the current Lang to
            ''' its caption.
            ''' </summary>
            Public Shared Function Next_btn() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Next"
                    Case 0 : Return "التالى"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The mirror of Next_btn. Each function reads Lang on its own, so if the language
            ''' changes between the two calls the pair can show different languages until both
            ''' captions are fetched again.
            ''' </summary>
            Public Shared Function Previous_btn() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Previous"
                    Case 0 : Return "السابق"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Unlike the other buttons, this one returns the empty string directly for an unknown
            ''' language instead of calling Keyword_Not_Specified. The caption the user sees is the
            ''' same empty text.
            ''' </summary>
            Public Shared Function Accept_Continue() As String
                ' The slash is part of the caption in both languages, so a single button carries
                ' both verbs. Lang 0 and 1 return here at once and never reach the Return below.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Accept/Continue"
                    Case 0 : Return "موافقة/إستمرار"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
        End Class
        ''' <summary>
        ''' Menu captions. Several pairs differ only in singular or plural, so the right member
        ''' depends on whether the menu acts on one record or on many.
        ''' </summary>
        Public Class Frms_menus
            ''' <summary>
            ''' Singular "Client". Show_EditClients_Answers_menu below is the plural form for all
            ''' clients' answers.
            ''' </summary>
            Public Shared Function Show_EditClientAnswers() As String
                ' Example: Lang = 1 gives "Show/Edit Client Answers". The plural member differs
                ' only by the "s" in "Clients" in English, and by the plural noun at the end of
                ' the Arabic text.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Show/Edit Client Answers"
                    Case 0 : Return "مشاهدة/تعديل إجابات العميل"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Plural of Show_EditClientAnswers. Unlike it, the name carries the _menu suffix. The
            ''' suffix does not change behaviour, because both follow the same Lang mapping.
            ''' </summary>
            Public Shared Function Show_EditClients_Answers_menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Show/Edit Clients Answers"
                    Case 0 : Return "مشاهدة/تعديل إجابات العملاء"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Plural form. DeleteAnswer_menu below is the single-answer form.
            ''' </summary>
            Public Shared Function DeleteAnswers_menu() As String
                ' Lang = 0 returns the Arabic plural text and Lang = 1 returns "Delete Answers".
                ' An unknown language gives the empty caption.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Delete Answers"
                    Case 0 : Return "حذف الإجابات"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Caption for deleting a single answer. The matching texts in Frms_Msgs are
            ''' QSureDelAnswer_msg for confirmation, AnswerDeleted_msg for success and
            ''' ErrorDeleteAnswer_msg for failure.
            ''' </summary>
            Public Shared Function DeleteAnswer_menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Delete Answer"
                    Case 0 : Return "حذف الإجابة"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The edit-answer window title is Frms_Titles.EditAnswer_title, which adds "Question"
            ''' in English. The menu caption and the title therefore do not read the same.
            ''' </summary>
            Public Shared Function EditAnswer_menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Answer"
                    Case 0 : Return "تعديل الإجابة"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The English says "Add New Answer", while Frms_Titles.addAnswer_title reads "Add
            ''' Question Answer". The caption and the title for adding an answer do not match.
            ''' </summary>
            Public Shared Function AddNewAnswer_menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Add New Answer"
                    Case 0 : Return "إضافة الإجابة جديدة"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The only survey-deletion text in the file. The deletion confirmation, success and
            ''' failure texts in Frms_Msgs speak of data, exams, areas, questions, answers or
            ''' categories, not surveys.
            ''' </summary>
            Public Shared Function DeleteSurvey_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Delete Survey"
                    Case 0 : Return "حذف الاستبيان"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Print caption for a single survey. PrintClientAnswers_Menu and PrintExam_Menu are
            ''' the other print captions, and each is a separate member with its own wording.
            ''' </summary>
            Public Shared Function PrintSurvey_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Print Survey"
                    Case 0 : Return "طباعةالاستبيان"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Returns the word for the menu itself rather than an action, unlike the other members
            ''' of this class.
            ''' </summary>
            Public Shared Function Menu_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Menu"
                    Case 0 : Return "القائمة"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Both languages name printing one client's answers. There is no plural form, unlike
            ''' the show/edit pair at the top of this class.
            ''' </summary>
            Public Shared Function PrintClientAnswers_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Print Client Answers"
                    Case 0 : Return "طباعةالإجابات العميل"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Matching texts in Frms_Msgs: AreaEdited_msg on success, and ErrorEditArea_msg or
            ''' ErrorloadtAreaData_msg when editing or loading the area fails.
            ''' </summary>
            Public Shared Function EditArea_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Area"
                    Case 0 : Return "تعديل المجال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Matching texts: QSureDelArea_msg asks for confirmation, AreaDeleted_msg reports
            ''' success, and ErrorAreaDelete_msg reports failure. ErrorDeleteAreawithQuestions_msg
            ''' words the case of an area that still has questions.
            ''' </summary>
            Public Shared Function DeleteArea_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Delete Area"
                    Case 0 : Return "حذف المجال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The English text is the same as Frms_Titles.AreaQuesManagement_area_title. The
            ''' Arabic texts of the two differ, so they cannot be merged without changing what
            ''' Arabic users see.
            ''' </summary>
            Public Shared Function QuestionArea_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Area Questions Management"
                    Case 0 : Return "إدارة اسئلة المجال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The outcome texts for adding an area are QAddingAnotherArea_msg on success and
            ''' ErrorAddnewArea_msg, ErrorSaveArea_msg or ErrorAreaAlreadyExist_msg on failure.
            ''' </summary>
            Public Shared Function AddNewArea_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Add New Area"
                    Case 0 : Return "إضافة مجال جديد"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The English matches Frms_Titles.EditCategory_title exactly. The Arabic menu text
            ''' uses the definite form of the noun and the title uses the indefinite one, so merging
            ''' the two would change the Arabic wording.
            ''' </summary>
            Public Shared Function EditCategory_menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Category"
                    Case 0 : Return "تعديل التقسيم"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Matching texts: QSureDelCategory_msg before deletion, DeleteCategory_Msg after
            ''' success, and ErrorCategoryDelete_msg on failure. ErrordeletingCategory_msg is the
            ''' same failure with "From Table" added.
            ''' </summary>
            Public Shared Function DeleteCategory_menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Delete Category"
                    Case 0 : Return "حذف التقسيم"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The possessive in the English caption ties the client data to one category. The
            ''' Arabic ends with a phrase meaning the data that belongs to the category.
            ''' </summary>
            Public Shared Function CatClientsdata_menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Category's Clients Data Management"
                    Case 0 : Return "ادارة بيانات العملاء الخاصة بالتقسيم"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Returns exactly the same texts as Frms_Titles.EditExam_title in both languages. A
            ''' wording change has to be made in both for the menu and the title to keep matching.
            ''' </summary>
            Public Shared Function EditExam_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Exam"
                    Case 0 : Return "تعديل الاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Matching texts in Frms_Msgs: QSureDelExam_msg before deleting, DelExam_msg after
            ''' success and ErrorExamDelete_msg on failure.
            ''' </summary>
            Public Shared Function DeleteExam_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Delete Exam"
                    Case 0 : Return "حذف الاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Returns exactly the same texts as Frms_Titles.ExamQuesManagement_title. A wording
            ''' change has to be made in both places for the menu and the title to keep matching.
            ''' </summary>
            Public Shared Function ExamQuesManagement_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Questions Management"
                    Case 0 : Return "ادارة اسئلةالاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Adds "Areas" to ExamQuesManagement_Menu. Frms_Titles.AreaSetupBase_title ("Exam
            ''' Areas Management") is worded differently again, so no title returns this exact text.
            ''' </summary>
            Public Shared Function ExamQuesAreasManagement_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Questions Areas Management"
                    Case 0 : Return "ادارة مجالات اسئلةالاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Pairs with ErrorLoadingExamDBPage_msg, whose text names the same exam database page.
            ''' </summary>
            Public Shared Function ExamDB_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Database"
                    Case 0 : Return "قاعدة بيانات الاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Print caption for an exam. It is kept separate from PrintSurvey_Menu, so survey and
            ''' exam print captions can be worded apart.
            ''' </summary>
            Public Shared Function PrintExam_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Print Exam"
                    Case 0 : Return "طباعة الاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            ''' <summary>
            ''' Worded for adding an exam inside a category. Frms_Titles.addNewExam_title is the
            ''' plain "Add New Exam", so this menu and that title differ.
            ''' </summary>
            Public Shared Function AddNwExamToCat_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Add New Exam To category"
                    Case 0 : Return "إضافةالاختبار جديد للتقسيم"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Caption for editing one question. The failure texts exist in two forms,
            ''' ErrorEditQuestion_msg for a single question and ErrorEditQuestions_msg for the
            ''' plural.
            ''' </summary>
            Public Shared Function EditQuestion_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Question"
                    Case 0 : Return "تعديل السؤال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Matching texts: QSureDelQuestion_msg asks for confirmation, QuestionDeleted_msg
            ''' reports success and ErrorDeleteQuestion_msg reports failure.
            ''' </summary>
            Public Shared Function DeleteQuestion_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Delete Question"
                    Case 0 : Return "حذف السؤال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Uses the singular "Question Answer Management". The window title
            ''' Frms_Titles.AnswerBase_title uses the plural "Question Answers Management", so the
            ''' two do not match in English.
            ''' </summary>
            Public Shared Function QuesAnswerManagement_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Question Answer Management"
                    Case 0 : Return "ادارة إجابة السؤال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Matching outcome texts: QAddAnotherAns_msg on success, ErrorSaveAns_msg or
            ''' ErrorAddingNwAns_msg on failure, and AnsAlreadyExist_msg for a repeated answer.
            ''' </summary>
            Public Shared Function AddNwAnsToQuestion_Menu() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Add New Answer To Question"
                    Case 0 : Return "إضافة إجابة جديده للسؤال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Message box texts. Every function in this class returns the empty string directly for a
        ''' language other than 0 or 1 and never goes through Keyword_Not_Specified. A message shown
        ''' under such a language is therefore blank. Confirmations and "add another" prompts are
        ''' worded as yes/no questions.
        ''' </summary>
        Public Class Frms_Msgs
            ''' <summary>
            ''' The English text ends with a space, as do AreaEdited_msg, DataEdited_msg and
            ''' Dataadded_msg. Anything joined to the end of it follows that space.
            ''' </summary>
            Public Shared Function EditsSaved_msg() As String
                ' Example: Lang = 7 matches no arm. The empty Case Else leaves the Select, and the
                ' Return below gives the empty string rather than Nothing.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edits Saved Successfully "
                    Case 0 : Return "تم حفظ التعديلات بنجاح"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Worded as a yes/no question in both languages, which combines the success notice
            ''' with the prompt to continue.
            ''' </summary>
            Public Shared Function QAddAnotherAns_msg() As String
                ' The success notice and the question share one string with no line break between
                ' them.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Answer Saved Successfully , Do You Want To Add Another Answer?"
                    Case 0 : Return "تم حفظ الإجابة بنجاح, هل تريد إضافة إجابة أخرى؟"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function QAddAnotherexam_msg() As String
                ' Same success-and-question pattern as QAddAnotherAns_msg, here for an exam's
                ' setup. QAddAnotherCat_msg, QAddingAnotherArea_msg and QAddAnotherQuestion_msg
                ' follow the same pattern.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam setup Saved Successfully , Do You Want To Add Another Exam?"
                    Case 0 : Return "تم حفظ اعدادات الاختبار بنجاح, هل تريد إضافة اختبار أخرى؟"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function ErrorSaveAns_msg() As String
                ' Asks the user to check the entered data. The plural ErrorSaveAnswers_msg has no
                ' such request, so the two are not interchangeable.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Saving Answer, Please Check Data Entered"
                    Case 0 : Return "خطأ اثناء محاولة حفظ الإجابة ,برجاء مراجعة البيانات"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function ErrorEditAns_msg() As String
                ' Edit counterpart of ErrorSaveAns_msg, with the same request to check the entered
                ' data.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Editing Answer, Please Check Data Entered"
                    Case 0 : Return "خطأ اثناء محاولة تعديل الإجابة ,برجاء مراجعة البيانات"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function AnsAlreadyExist_msg() As String
                ' Wording for a repeated answer. Nothing in this class compares answers, so
                ' finding the duplicate is the caller's job.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Answer Already Exists, Please Check Data Entered"
                    Case 0 : Return "هذة الإجابة موجودة بالفعل ,برجاء التأكد من البيانات"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function ErrorAddingPhoto_msg() As String
                ' Failure text for adding a photo. pleaseAddPhoto_Msg is the prompt when no photo
                ' is given, and OnlineExamination_Btn.AddPhoto_btn is the button caption.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Adding Photo"
                    Case 0 : Return "خطأ اثناء محاولة إضافة صورة"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function DeleteCategory_Msg() As String
                ' Although the name has no past tense, the text reports a completed deletion. The
                ' confirmation question is QSureDelCategory_msg.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Category Deleted Successfully"
                    Case 0 : Return "تم حذف التقسيم بنجاح"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function EnterAnswer_Msg() As String
                ' Prompt for a missing answer text. EnterQuestion_Msg, EnterQuestionScore_Msg and
                ' EnterQuestionType_Msg are the prompts for the question side.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Enter Answer"
                    Case 0 : Return "برجاء إدخال الإجابة"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function EnterNoOfQuest_Msg() As String
                ' Prompt for the question count. The field label for the same value is
                ' GeneralFields.QuestionCount_field, which returns Object.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Enter Number Of Questions"
                    Case 0 : Return "برجاء إدخال عدد الاسئلة"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Both texts stop right after "more than", with no number and no full stop. Any limit
            ''' the user is meant to see is not part of this string.
            ''' </summary>
            Public Shared Function NotAllowedToAddMore_Msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "It Is Not Allowed To Add More Than"
                    Case 0 : Return "لا يمكن إضافة اكثر من"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' The limit is fixed at one answer in the wording itself, unlike
            ''' NotAllowedToAddMore_Msg.
            ''' </summary>
            Public Shared Function NotAllowedToAddMoreThnOne_Msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "It Is Not Allowed To Add More Than One Answer To This Question"
                    Case 0 : Return "لا يمكن إضافة اكثر من إجابة لهذا السؤال"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Contains no count, so any number shown with it is not part of this string.
            ''' </summary>
            Public Shared Function AnswersForThisQuestion_Msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Answers For This Question"
                    Case 0 : Return "إجابات لهذا السؤال"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Points the user to editing the question, so the wording treats the allowed number of
            ''' answers as a setting of the question.
            ''' </summary>
            Public Shared Function IncNumberOfAns_Msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "If You Want To Increase Number Of Answers , Please Edit Question To Allow That"
                    Case 0 : Return "اذا اردت زيادة عدد الإجابات , برجاء تعديل السؤال ليسمح بذلك"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Suggests changing either the answer score or the question score.
            ''' AnswersScoreExceed_Msg below suggests going back to the previous question score, so
            ''' the two messages are not interchangeable.
            ''' </summary>
            Public Shared Function AnsScoreExceed_Msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Answer Score For this Question Has Exceeded The Score Determined For This Question , Please Edit The Answer Score Or Edit The Question Score"
                    Case 0 : Return "درجة إجابة السؤال قد تعدت الدرجة المحددة للسؤال , برجاء تعديل درجة الإجابة أو تعديل درجة السؤال"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Refers to the scores of all answers together, and offers a return to the previous
            ''' question score as one remedy.
            ''' </summary>
            Public Shared Function AnswersScoreExceed_Msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Answers Score For this Question Has Exceeded The Score Determined For This Question , Please Return To The  Previous Question Score Or Edit The Question Score"
                    Case 0 : Return "درجة إجابات هذاالسؤال قد تعدت الدرجة المحددة للسؤال , برجاء العوده لدرجة السؤال السابقة أو تعديل درجة السؤال"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function


            ''' <summary>
            ''' Plural form of ErrorSaveAns_msg, without the request to check the data.
            ''' </summary>
            Public Shared Function ErrorSaveAnswers_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Saving Answers"
                    Case 0 : Return "خطأ اثناء محاولة حفظ الإجابات"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Failure text for saving an exam. ErrorAddingNwExam_msg covers adding a new exam to
            ''' the table, and ExamAlreadyExist_msg covers a repeated exam.
            ''' </summary>
            Public Shared Function ErrorSaveExam_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Saving Exam"
                    Case 0 : Return "خطأ اثناء محاولة حفظ الاختبار"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' General failure text for saving edits, not tied to any kind of record.
            ''' EditsSaved_msg is its success counterpart.
            ''' </summary>
            Public Shared Function ErrorSaveEdits_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Saving Edits"
                    Case 0 : Return "خطأ اثناء محاولة حفظ التعديلات"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' One of several page-loading failure texts. Each names its own page, so the message
            ''' tells the user which screen failed to load.
            ''' </summary>
            Public Shared Function ErrorLoadingAnsPage_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Answers Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحة الإجابات"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' A yes/no question ending in a question mark in both languages, like the other
            ''' QSureDel texts.
            ''' </summary>
            Public Shared Function QSureDelAnswer_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Are you Sure You Want To Delete Answer?"
                    Case 0 : Return "هل تريد تأكيد حذف الإجابة؟"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Failure after an answer deletion. AnswerDeleted_msg is the matching success text.
            ''' </summary>
            Public Shared Function ErrorDeleteAnswer_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Deleting Answer"
                    Case 0 : Return "خطأ اثناء محاولة حذف الإجابة"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Generic deletion failure with no kind of record named. DataDeleted_msg and
            ''' QSureDelData_msg complete the same generic set.
            ''' </summary>
            Public Shared Function ErrorDeleteData_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Deleting Data"
                    Case 0 : Return "خطأ اثناء محاولة حذف البيانات"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function ErrorDeleteQuestion_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Deleting Question"
                    Case 0 : Return "خطأ اثناء محاولة حذف السؤال"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function QSureDelQuestion_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Are you Sure You Want To Delete Question?"
                    Case 0 : Return "هل تريد تأكيد حذف السؤال؟"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Success-and-question text for areas. The failure texts are ErrorSaveArea_msg and
            ''' ErrorAddnewArea_msg, and a repeated area gives ErrorAreaAlreadyExist_msg.
            ''' </summary>
            Public Shared Function QAddingAnotherArea_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Area Added Successfully , Do You Want To Add Another Area?"
                    Case 0 : Return "تم إضافة المجال بنجاح, هل تريد إضافة مجال أخر؟"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function ErrorSaveArea_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Saving Area"
                    Case 0 : Return "خطأ اثناء محاولة حفظ المجال"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Names the area's data explicitly, unlike the general ErrorEditdata_msg below.
            ''' </summary>
            Public Shared Function ErrorEditArea_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Editing Area Data"
                    Case 0 : Return "خطأ اثناء محاولة تعديل بيانات المجال"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' The Arabic text ends with a space, as it does in Erroradddata_msg and
            ''' ErrorAddingDataEdited_msg. The English text does not.
            ''' </summary>
            Public Shared Function ErrorEditdata_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Editing Data"
                    Case 0 : Return "خطأ اثناء محاولة تعديل البيانات "
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function Erroradddata_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Adding Data"
                    Case 0 : Return "خطأ اثناء محاولة إضافة البيانات "
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Prompt that goes with GeneralFields.AreaCode_field. The text only asks for a code
            ''' and does not say what makes a code valid.
            ''' </summary>
            Public Shared Function EnterAreaCode_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Make Sure You Entered Area Code"
                    Case 0 : Return "برجاء التأكد من إدخال كود المجال"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Prompt that goes with GeneralFields.AreaName_field.
            ''' </summary>
            Public Shared Function EnterAreaName_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Make Sure You Entered Area Name"
                    Case 0 : Return "برجاء التأكد من إدخال اسم المجال"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' The English asks for the exam title, matching the English "Exam Title" of
            ''' GeneralFields.ExamName_field.
            ''' </summary>
            Public Shared Function EnterExamName_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Make Sure You Entered Exam Title"
                    Case 0 : Return "برجاء التأكد من إدخال اسم الإختبار"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Names the exam areas management page, the same wording that
            ''' Frms_Titles.AreaSetupBase_title uses in English.
            ''' </summary>
            Public Shared Function ErrorLoadingAreaPage_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Exams Areas Management Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحة إدارة مجالات الإختبارات"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function QSureDelArea_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Are you Sure You Want To Delete Area?"
                    Case 0 : Return "هل تريد تأكيد حذف المجال؟"
                    Case Else
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Success text after editing an area. ErrorEditArea_msg is the failure counterpart.
            ''' </summary>
            Public Shared Function AreaEdited_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Area Edited Successfully "
                    Case 0 : Return "تم تعديل المجال بنجاح"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function DataEdited_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Data Edited Successfully "
                    Case 0 : Return "تم تعديل البيانات بنجاح"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function Dataadded_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Data Added Successfully "
                    Case 0 : Return "تم إضافة البيانات بنجاح"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function AreaDeleted_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Area Deleted Successfully"
                    Case 0 : Return "تم حذف المجال بنجاح"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function QuestionDeleted_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Question Deleted Successfully"
                    Case 0 : Return "تم حذف السؤال بنجاح"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function AnswerDeleted_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Answer Deleted Successfully"
                    Case 0 : Return "تم حذف الإجابة بنجاح"
                    Case Else
                End Select
                Return ""
            End Function

            ''' <summary>
            ''' Generic success text for a deletion, paired with QSureDelData_msg and
            ''' ErrorDeleteData_msg.
            ''' </summary>
            Public Shared Function DataDeleted_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Data Deleted Successfully"
                    Case 0 : Return "تم حذف البيانات بنجاح"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function

            Public Shared Function ErrorAreaDelete_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Deleting Area"
                    Case 0 : Return "خطأ اثناء محاولة حذف المجال"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Returns exactly the same texts as ErrorLoadingQuestionsPage_msg. A wording change
            ''' has to be made in both functions.
            ''' </summary>
            Public Shared Function ErrorQuestionsPage_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Questions Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحة الاسئلة"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' The two failure texts for loading a single record, one for an area and one for an
            ''' answer, differ only in the noun.
            ''' </summary>
            Public Shared Function ErrorloadtAreaData_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Area Data"
                    Case 0 : Return "خطأ اثناء محاولة تحميل بيانات المجال"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorloadtAnswerData_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Answer Data"
                    Case 0 : Return "خطأ اثناء محاولة تحميل بيانات الإجابة"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Failure text for adding an area. ErrorSaveArea_msg is a separate text for saving
            ''' one, so the caller's choice decides which verb the user reads.
            ''' </summary>
            Public Shared Function ErrorAddnewArea_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Adding New Area"
                    Case 0 : Return "خطأ اثناء محاولة إضافة مجال جديد"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Reports a repeated area by saying it was saved before. AnsAlreadyExist_msg and
            ''' CatAlreadyExist_msg say the record already exists instead.
            ''' </summary>
            Public Shared Function ErrorAreaAlreadyExist_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Area Saved Before , Please Make sure Of Area Data You Entered"
                    Case 0 : Return "تم حفظ هذا المجال من قبل, برجاء التأكد من بيانات المجال"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Supplies only the wording of this rule. Nothing in this class checks whether an area
            ''' has questions.
            ''' </summary>
            Public Shared Function ErrorDeleteAreawithQuestions_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "This Area Has Questions, To Delete Area You Have To Delete Questions Firstly"
                    Case 0 : Return "هذا المجال يحتوى على اسئلة, لحذف المجال يجب حذف الاسئلة اولاً"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function SelectrecordToEdit_msg() As String
                ' Shown when an edit needs a selected row. The Arabic speaks of a row and the
                ' English of a record.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Select Record To Edit"
                    Case 0 : Return "برجاء اختيار صف لتعديله"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function SelectrecordToDelete_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Select Record To Delete"
                    Case 0 : Return "برجاء اختيار صف لحذفه"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' The rule that the display order cannot be 0 is only stated here and is not checked
            ''' anywhere in this class.
            ''' </summary>
            Public Shared Function ErrorAreaDisplayOrder_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Area Display Order Can't Be 0،Please Enter Correct Display Order"
                    Case 0 : Return "ترتيب عرض المجال لا يمكنه ان يكون 0، برجاء إدخال ترتيب العرض الصحيح"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorAddnewcategorypage_msg() As String
                ' Names the add-category page. The title for adding a category is
                ' addCategory_title in Frms_Titles.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Add New Category Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحةإضافة تقسيم"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function QAddAnotherCat_msg() As String
                ' Same success-and-question pattern as the other QAddAnother texts, here for a
                ' category.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Category Saved Successfully ، Do You Want To Add Another Category?"
                    Case 0 : Return "تم حفظ التقسيم بنجاح ، هل تريد إضافة تقسيم أخر؟"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorSaveCat_msg() As String
                ' Category counterpart of ErrorSaveAns_msg, with the same request to check the
                ' data.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Saving Category, Please Check Data Entered"
                    Case 0 : Return "خطأ اثناء محاولة حفظ التقسيم،برجاء مراجعة البيانات"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorEditCat_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Editing Category, Please Check Data Entered"
                    Case 0 : Return "خطأ اثناء محاولة تعديل التقسيم،برجاء مراجعة البيانات"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function CatAlreadyExist_msg() As String
                ' Wording for a repeated category. No comparison is made here, so finding the
                ' duplicate happens elsewhere.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Category Already Exists, Please Check Category Data Entered"
                    Case 0 : Return "هذاالتقسيم موجود بالفعل ,برجاء التأكد من البيانات التقسيم"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function QuestionAlreadyExist_msg() As String
                ' Question counterpart of CatAlreadyExist_msg and ExamAlreadyExist_msg.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Question Already Exists, Please Check Question Data  you Entered"
                    Case 0 : Return "هذاالسؤال موجود بالفعل ,برجاء التأكد من البيانات السؤال"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function EnterCategoryName_msg() As String
                ' Prompt that goes with GeneralFields.CategoryName_Field.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Make Sure You Entered Category Name"
                    Case 0 : Return "برجاء التأكد من إدخال اسم التقسيم"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorsavenewCat_msg() As String
                ' Differs from ErrorSaveCat_msg by naming a new category and by having no request
                ' to check the data.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Saving New Category"
                    Case 0 : Return "خطأ اثناء محاولة حفظ تقسيم جديد"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorLoadSoftware_msg() As String
                ' Not tied to any exam record. It names loading the program as a whole.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Software"
                    Case 0 : Return "خطأ اثناء محاولة تحميل البرنامج"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorAddingNwCat_msg() As String
                ' ErrorAddingNwCat_msg, ErrorAddingNwAns_msg, ErrorAddingNwExam_msg and
                ' ErrorAddingDataEdited_msg all mention a table in English.
                ' ErrorAddingNwQuestion_msg does not.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Adding New Category To Table"
                    Case 0 : Return "خطأ اثناء محاولة إضافة التقسيم الجديد للجدول"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorAddingNwAns_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Adding New Answer To Table"
                    Case 0 : Return "خطأ اثناء محاولة إضافة إجابة الجديدة للجدول"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorAddingNwQuestion_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Adding New Question"
                    Case 0 : Return "خطأ اثناء محاولة إضافة سؤال جديد"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorAddingDataEdited_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Adding Edited Data To Table"
                    Case 0 : Return "خطأ اثناء محاولة إضافة البيانات المعدلة للجدول "
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function QSureDelCategory_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Are you Sure You Want To Delete Category?"
                    Case 0 : Return "هل تريد تأكيد حذف التقسيم؟"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function

            Public Shared Function ErrorCategoryDelete_msg() As String
                ' Shorter sibling of ErrordeletingCategory_msg, which adds "From Table".
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Deleting Category"
                    Case 0 : Return "خطأ اثناء محاولة حذف التقسيم"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorExamDelete_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Deleting Exam"
                    Case 0 : Return "خطأ اثناء محاولة حذف الإختبار"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function QSureDelExam_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Are you Sure You Want To Delete Exam?"
                    Case 0 : Return "هل تريد تأكيد حذف الإختبار؟"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function

            Public Shared Function QSureDelData_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Are you Sure You Want To Delete Data?"
                    Case 0 : Return "هل تريد تأكيد حذف البيانات؟"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function SelectCatToDelete_msg() As String
                ' Selection prompt for deleting a category. SelectrecordToDelete_msg is the
                ' generic one.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Select Category To Delete"
                    Case 0 : Return "برجاء اختيار التقسيم لحذفه"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrordeletingCategory_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Deleting Category From Table"
                    Case 0 : Return "خطأ اثناء محاولة حذف التقسيم من للجدول"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorLoadingCatPage_msg() As String
                ' Names the categories page. It is the category counterpart of
                ' ErrorLoadingAreaPage_msg and ErrorLoadingQuestionsPage_msg.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Categories Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحةالتقسيمات"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            ''' <summary>
            ''' Same texts as ErrorQuestionsPage_msg above.
            ''' </summary>
            Public Shared Function ErrorLoadingQuestionsPage_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Questions Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحة الاسئلة"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorLoadingEdits_msg() As String
                ' Speaks of loading edits into a table. ErrorAddingDataEdited_msg speaks of adding
                ' edited data to one, so the two describe different steps.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Edits In Table"
                    Case 0 : Return "خطأ اثناء محاولة تحميل التعديلات فى الجدول"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function DelExam_msg() As String
                ' Success notice after deleting an exam. QSureDelExam_msg and ErrorExamDelete_msg
                ' complete the set.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Deleted Successfully"
                    Case 0 : Return "تم حذف الاختبار بنجاح"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorAddingNwExam_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Adding New Exam To Table"
                    Case 0 : Return "خطأ اثناء محاولة إضافة اختبار جديد للجدول"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorSearchRequiredData_msg() As String
                ' Generic search failure. The two texts below name the area and the question type
                ' searched for, which match the two search captions in Frm_ExamQuestion.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Searching About Required Data"
                    Case 0 : Return "خطأ اثناء محاولة البحث عن البيانات المطلوبة"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorSearchRequiredArea_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Searching About Required Area"
                    Case 0 : Return "خطأ اثناء محاولة البحث عن المجال المطلوب"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorSearchRequiredQuestionsType_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Searching About Questions Type Required"
                    Case 0 : Return "خطأ اثناء محاولة البحث عن نوع الاسئلة المطلوب"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorSaveQuestion_msg() As String
                ' Failure when saving a question. ErrorAddingNwQuestion_msg covers adding one, and
                ' QuestionAlreadyExist_msg covers a repeated question.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Saving Question"
                    Case 0 : Return "خطأ اثناء محاولة حفظ السؤال"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorEditQuestion_msg() As String
                ' Singular form. ErrorEditQuestions_msg below is the plural text.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Editing Question"
                    Case 0 : Return "خطأ اثناء محاولة تعديل السؤال"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorEditQuestions_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Editing Questions"
                    Case 0 : Return "خطأ اثناء محاولة تعديل الاسئلة"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function QAddAnotherQuestion_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Question Added Successfully , Do You Want To Add Another Question?"
                    Case 0 : Return "تم إضافة السؤال بنجاح, هل تريد إضافة سؤال أخر؟"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorLoadingEditExamPage_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Edit Exam Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحة تعديل الاختبار"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorLoadingEditQuestionsPage_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Edit Questions Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحة تعديل الاسئلة"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorLoadingExamDBPage_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Exam Database Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحة قاعدة بيانات الاختبار"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorLoadingAddNewExamPage_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Add New Exam Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحة إضافة اختبار جديد"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function ErrorLoadingAddNewQuesPage_msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Error While Loading Add New Question Page"
                    Case 0 : Return "خطأ اثناء محاولة تحميل صفحة إضافة سؤال جديد"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function EnterQuestion_Msg() As String
                ' The prompts that go with GeneralFields.Question_Field, QScore_Field and
                ' QuestionType_Field follow here in that order.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Enter Question"
                    Case 0 : Return "برجاء إدخال السؤال"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function EnterQuestionScore_Msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Enter Question Score"
                    Case 0 : Return "برجاء إدخال درجةالسؤال"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function SelectSpecificArea_Msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Enter Question Area"
                    Case 0 : Return "اختر مجال محدد"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function EnterQuestionType_Msg() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Enter Question Type"
                    Case 0 : Return "برجاء إدخال نوع السؤال"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function pleaseAddPhoto_Msg() As String
                ' Prompt when a photo is required but missing. ErrorAddingPhoto_msg covers a
                ' failed addition.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Add Photo"
                    Case 0 : Return "برجاء إضافة صورة"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function selectNoOfSelections_Msg() As String
                ' This prompt and GeneralFields.MaximumNumberOfSelection_Field name the same idea
                ' with different English words, "Choices" here and "Selections" there.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Select No. Of Choices Available"
                    Case 0 : Return "برجاءاختيار عدد الاختيارات المتاحة"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function
            Public Shared Function EnterClientName_Msg() As String
                ' Prompt that goes with GeneralFields.ClientName_Field.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Enter Client Name"
                    Case 0 : Return "برجاء إدخال اسم العميل"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function EnterClientNumber_Msg() As String
                ' Asks for a client number. No label function in this file returns that exact
                ' wording.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Please Enter Client Number"
                    Case 0 : Return "برجاء إدخال رقم العميل"
                    Case Else
                End Select
                Return ""
            End Function
            Public Shared Function ExamAlreadyExist_msg() As String
                ' Exam counterpart of CatAlreadyExist_msg, with the same request to check the
                ' entered data.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Already Exists, Please Check Exam Data Entered"
                    Case 0 : Return "هذاالاختبار موجود بالفعل ,برجاء التأكد من البيانات الاختبار"
                    Case Else 'NOTHING
                End Select
                Return ""
            End Function

        End Class
        ''' <summary>
        ''' Window titles. For an unknown language each title is the empty string, reached through
        ''' Keyword_Not_Specified.
        ''' </summary>
        Public Class Frms_Titles
            Public Shared Function EditAnswer_title() As String
                ' Example: Lang = 1 returns "Edit Question Answer" and Lang = 0 the Arabic text.
                ' Lang = 3 goes through Keyword_Not_Specified and ends as the empty string.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Question Answer"
                    Case 0 : Return "تعديل إجابة السؤال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function AnswerBase_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Question Answers Management"
                    Case 0 : Return "إدارة إجابات السؤال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function addAnswer_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Add Question Answer"
                    Case 0 : Return "إضافة إجابة السؤال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function AreaSetupBase_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Areas Management"
                    Case 0 : Return "إدارة مجالات الإختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function addCategory_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Add New Category"
                    Case 0 : Return "إضافة تقسيم جديد"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function EditCategory_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Category"
                    Case 0 : Return "تعديل تقسيم"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Differs from MainCategory2_title below only by the word for categories, in both
            ''' languages.
            ''' </summary>
            Public Shared Function MainCategory1_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Polls Categories And Customers Satisfaction Surveys"
                    Case 0 : Return "تقسيمات إستطلاعات رأى و تقيمات رضاء العملاء"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function MainCategory2_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Polls And Customers Satisfaction Surveys"
                    Case 0 : Return "إستطلاعات رأى و تقيمات رضاء العملاء"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function AddEditQuestion_Edit_title() As String
                ' Edit and add titles for the question form are two members,
                ' AddEditQuestion_Edit_title and AddEditQuestion_add_title. Nothing here picks
                ' between them, so the caller decides which one applies.
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Exam Questions"
                    Case 0 : Return "تعديل اسئلةالاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function AddEditQuestion_add_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Add New Question"
                    Case 0 : Return "إضافة سؤال جديد"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function ExamQuesManagement_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Exam Questions Management"
                    Case 0 : Return "ادارة اسئلةالاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Returns the "all areas" text, not a management title, although its name continues
            ''' ExamQuesManagement_title.
            ''' </summary>
            Public Shared Function ExamQuesManagement2_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "All Areas"
                    Case 0 : Return "جميع المجالات"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function AreaQuesManagement_area_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Area Questions Management"
                    Case 0 : Return "ادارة اسئلةالمجال"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function EditExam_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Edit Exam"
                    Case 0 : Return "تعديل الاختبار"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function addNewExam_title() As String
                Select Case SoftexEngine.Lang
                    Case 1 : Return "Add New Exam"
                    Case 0 : Return "إضافة اختبار جديد"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Labels shared across forms and reports. ExamName_field, EDescription_field,
    ''' Requirements_field, Instructions_field, Exam_time_field, QuestionCount_field,
    ''' ExamStatus_field, ExamIsOneWay_field and ExamIsAllowedToDelay_field have no As clause, so
    ''' their return type is Object. Assigning their result to a String depends on an implicit
    ''' conversion, which Option Strict On would reject.
    ''' </summary>
    Public Class GeneralFields
        Public Shared Function MaximumNumberOfSelection_Field() As String
            ' Label for the limit on how many choices may be picked. selectNoOfSelections_Msg is
            ' the prompt when that limit is missing.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Max. Number of Selections"
                Case 0 : Return "الحد الأقصى للإختيارات"
                ' The single-line Case Else works the same as the two-line form used elsewhere.
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function QScore_Field() As String
            ' Score label on the question side. AScore_Field is the answer-side label, and the two
            ' exceed messages in Frms_Msgs describe the answer scores going past this one.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Question Score"
                Case 0 : Return "درجة السؤال"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function CustomerSatisfaction_Field() As String
            ' Labels a percentage, but the text has no percent sign. Any sign or number shown with
            ' it is not part of this string.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Customer Satisfaction Percent"
                Case 0 : Return "نسبة رضاء العميل"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Photo_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Photo"
                Case 0 : Return "الصورة"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function QuestionType_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Question Type"
                Case 0 : Return "نوع السؤال"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function QuestionArea_Field() As String
            ' Plain label. Frm_AddEditQuestion.AreaName_field and RealtedToArea_Field word the
            ' same link between question and area differently.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Question Area"
                Case 0 : Return "مجال السؤال"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function HasImage_Field() As String
            ' Ends with a question mark in both languages, like Active, so it reads as a yes/no
            ' label.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Has Image?"
                Case 0 : Return "يحتوى على صورة؟"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Question_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Question"
                Case 0 : Return "السؤال"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Hint_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Hint"
                Case 0 : Return "توضيح"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Remarks_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Remarks"
                Case 0 : Return "ملاحظات"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Serial_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Serial"
                Case 0 : Return "التسلسل"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns exactly the same texts as Name_Field. Both have to be changed together for the
        ''' labels to stay the same.
        ''' </summary>
        Public Shared Function Name_Field_space() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Name"
                Case 0 : Return "الإسم"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The wording differs from Frm_UserAnswerRecords.AccountID_Field, so the caption depends
        ''' on which class the caller names.
        ''' </summary>
        Public Shared Function AccountID_Field_space() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Account ID"
                Case 0 : Return "الكود"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Scode_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Data Entry"
                Case 0 : Return "مُدخل البيانات"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Name_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Name"
                Case 0 : Return "الإسم"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ServerNow_Field() As String
            ' Returns the created-date label. Date_Space at the top of the file is the plain date
            ' label.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Date Created"
                Case 0 : Return "تاريخ الإنشاء"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Answer_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Answer"
                Case 0 : Return "الإجابة"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function AreaName_field() As String
            ' Plain area name label. The two form classes above hold the question-form variant and
            ' the search variant of the same name.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Area Name"
                Case 0 : Return "اسم المجال"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function CategoryName_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Category Name"
                Case 0 : Return "اسم التقسيم"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Declared without As String, so the result is typed Object. It shares its name with
        ''' Frm_AddEditQuestion.ExamName_field, which returns a different text.
        ''' </summary>
        Public Shared Function ExamName_field()
            Select Case SoftexEngine.Lang
                Case 1 : Return "Exam Title"
                Case 0 : Return "اسم الإختبار"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function EDescription_field()
            ' Like ExamName_field, this returns Object. With Lang = 1 the Object holds the String
            ' "Exam Description". With an unknown Lang it holds the empty String from
            ' Keyword_Not_Specified, and every path yields a String, never Nothing.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Exam Description"
                Case 0 : Return "وصف الإختبار"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Requirements_field()
            ' Also typed Object. A caller that wants String members on the result has to convert
            ' it or rely on late binding.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Exam Requirements"
                Case 0 : Return "متطلبات الإختبار"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Instructions_field()
            Select Case SoftexEngine.Lang
                Case 1 : Return "Exam Instructions"
                Case 0 : Return "تعليمات الإختبار"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Exam_time_field()
            ' Labels the duration. The Arabic word means the length of the exam.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Exam Time"
                Case 0 : Return "مدة الإختبار"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function QuestionCount_field()
            ' Object-typed label for the count that Frms_Msgs.EnterNoOfQuest_Msg asks for.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Number Of Questions"
                Case 0 : Return "عدد الاسئلة"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function AScore_Field() As String
            ' Score label on the answer side, typed As String, unlike the Object-typed exam labels
            ' just above it.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Answer Score"
                Case 0 : Return "درجة الإجابة"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function AnswerDisplayOrder_field() As String
            ' Label for the answer ordering. AreaDisplayOrder_field below is the area one, and
            ' only the area order has a stated rule, the one in
            ' Frms_Msgs.ErrorAreaDisplayOrder_msg.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Answer Display Order"
                Case 0 : Return "ترتيب عرض الإجابة"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ADescription_field() As String
            ' Area description label. EDescription_field gives the exam description label and
            ' returns Object, while this one returns String.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Area Description"
                Case 0 : Return "وصف المجال"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function AreaCode_field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Area Code"
                Case 0 : Return "كودالمجال"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function AreaDisplayOrder_field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Area Display Order"
                Case 0 : Return "ترتيب عرض المجال"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Active() As String
            ' Yes/no style label for the active flag, ending with a question mark in both
            ' languages.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Active?"
                Case 0 : Return "فعال؟"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ClientName_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Client Name"
                Case 0 : Return "اسم العميل"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function SelectExam_Field() As String
            ' Worded as an instruction to pick an exam, not as a column name.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Select Exam"
                Case 0 : Return "اختر اختبار"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function RealtedToArea_Field() As String
            ' Worded as an instruction to relate something to an area. The Arabic reads as
            ' belonging to an area.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Relate To Area"
                Case 0 : Return "يتبع لمجال"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ClientJob_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Job"
                Case 0 : Return "الوظيفة"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function clientEmail_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Email"
                Case 0 : Return "البريد الإليكترونى"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Address_Field() As String
            Select Case SoftexEngine.Lang
                Case 1 : Return "Address"
                Case 0 : Return "العنوان"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ExamStatus_field()
            ' Uses the single-line Case Else form, which behaves the same as the two-line form.
            ' With no As clause, the result is typed Object.
            Select Case SoftexEngine.Lang
                Case 1 : Return "Exam Status"
                Case 0 : Return "حالة الإختبار"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ExamIsOneWay_field()
            ' The caption asks whether returning to change an answer is allowed. That question,
            ' not the member name, is what the user reads when setting the value.
            Select Case SoftexEngine.Lang
                Case 1 : Return "It Is Allowed To Return Back?"
                Case 0 : Return "يمكن العودة لتعديل الإجابة؟"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ExamIsAllowedToDelay_field()
            ' The caption asks whether putting off an answer is allowed. Like the two labels above
            ' it, it returns Object.
            Select Case SoftexEngine.Lang
                Case 1 : Return "It Is Allowed To Delay Answer?"
                Case 0 : Return "يمكن تأجيل اجابة سؤال؟"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
    End Class
End Class
