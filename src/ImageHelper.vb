''' <summary>
''' Names of images in the main form's iconList (see the ICON_INDEX_* constants in Globals).
''' </summary>
Public Enum ImageHelper As Integer
    ePKF_Interfaces = ICON_INDEX_INSURANCE
    ePKF_IntakeCase16x16 = ICON_INDEX_POCKETRX
    ePKF_Tools = ICON_INDEX_INSURANCE_EXPIRED
    ePKF_NoteBook16x16 = ICON_INDEX_NOTES
    ePKF_Stethoscope16x16 = ICON_INDEX_INSURANCE_RX_COPAY
    ePKF_Injection16x16 = ICON_INDEX_INSURANCE_SERVICE_COPAY
    ePKF_LightGray_Copy = ICON_INDEX_COPY
    ePKF_LightGray_Scissors = ICON_INDEX_CUT
    ePKF_LightGray_Paste = ICON_INDEX_PASTE
    ePKF_LightGray_Undo = ICON_INDEX_UNDO
End Enum
