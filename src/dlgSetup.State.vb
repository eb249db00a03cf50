Partial Friend Class dlgSetup
    Inherits baseDlg

    Dim _generalChanged As Boolean = False      ' true if any changes have been made
    Dim _contactsChanged As Boolean = False
    Dim _contactNotesChanged As Boolean = False
    Dim _appraisalsChanged As Boolean = False
    Dim _appraisalItmsChanged As Boolean = False

    ' ----------------------------------------------------------------
    Dim _versionToRun As Integer = 0                    ' app version to work at 

    Dim _allowClose As Boolean = True

    ' ----------------------------------------------------------------

    Dim _cancelChecked As Boolean = False

    ''' <summary>
    ''' Field initializers run before InitializeComponent, so these table names are read once when
    ''' the dialog is created. Later changes to the gApp values are not seen here.
    ''' </summary>
    Dim _contactsTblName As String = gApp._tblContacts

    ''' <summary>
    ''' Each pipe-separated name here is also the Name of a list box, as InitializeComponent sets it.
    ''' The other list-field strings follow the same pattern.
    ''' </summary>
    Dim _contactListFields As String = "County|Country|Finance_Terms|Industry_Type|Classification"

    Dim _contactNotesTblName As String = gApp._tblContactNotes
    Dim _contactNotesListFields As String = "Communication_Type"

    Dim _appraisalsTblName As String = gApp._tblAppraisals
    Dim _appraisalListFields As String = "Appraisal_Status"

    Dim _appraisalItmsTblName As String = gApp._tblAppraisalItems
    Dim _appraisalItmsListFields As String = "Item_Unit|Item_Type|Item_Condition"

    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the designer components
        ' throws.
        Try
            ' components stays Nothing when the designer created no container-held components, so
            ' it is checked first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
