''' <summary>
''' Action codes that the record page sends to a table object's RunToolsOption.
''' </summary>
Friend Enum CtrlActions As Integer
    PARENT_USER = 100
    PARENT_CHECK = 200
    COMBO_REFRESH = 300
    ADD_LOOKUP_VALUE = 400
    AUTONUM_RESEED = 500
    ''' <summary>A field's button was clicked (buttonText is its caption).</summary>
    AUTONUM = 600
    GET_COPY_SOURCE = 700
    POPUP_COLOR_CHOOSER = 800
    POPUP_TEXT_EDITOR = 900
    ''' <summary>A check box changed (fieldValue "Yes"/"No").</summary>
    OPEN_FILE_LOCATION = 910
    OPEN_MEDIA_FILE = 915
End Enum
