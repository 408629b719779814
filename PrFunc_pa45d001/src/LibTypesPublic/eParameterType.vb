' Parameter kinds with fixed values 0 to 3: value, text, combo box, text date.
Namespace LibTypesPublic

Public Enum eParameterType
    Value = 0
    Text = 1
    ComboBox = 2
    TextDate = 3
End Enum
End Namespace
