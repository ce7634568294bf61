Namespace DateTimePickerControl

    ''' <summary>
    ''' How DatePicker writes its date: Short and Long follow the culture, Medium is "d-MMM-yyyy".
    ''' </summary>
    Public Enum DateTimePickerFormat
        [Short]
        Medium
        [Long]
    End Enum

End Namespace
