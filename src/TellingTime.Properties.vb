' Declares the user-editable options of the telling-time set and lists them in a property grid.
' Each option is a plain property over a field in TellingTime.vb; the attributes give the label
' shown for each enumeration value, in enumeration order, and limit ClockDiameter to 50 through
' 400. GetProperties adds the six options between GetInitialProperties and GetFinalProperties and
' tags each with the kind of update a change calls for.
Imports ZallaLor.MathResourceStudio.DocData
Imports ZallaLor.MathResourceStudio.Enums
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Partial Public Class TellingTime
    Inherits ExerciseSet

#Region "Properties-Public"

    ''' <summary>
    ''' Read by SetOptions; with Mixed, each clock gets its own direction.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Digital to Analog", "Analog to Digital", "Mixed")> _
    Public Property Conversion() As TellingTimeConversionEnumeration
        Get
            Return _conversion
        End Get
        Set(ByVal value As TellingTimeConversionEnumeration)
            _conversion = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("1 Minute", "5 Minutes", "10 Minutes", "15 Minutes", "30 Minutes", "60 Minutes")> _
    Public Property Increments() As TellingTimeIncrementEnumeration
        Get
            Return _increments
        End Get
        Set(ByVal value As TellingTimeIncrementEnumeration)
            _increments = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("12 Hour", "24 Hour")> _
    Public Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs("12:00", "1200")> _
    Public Property Format24Hour() As TimeFormat24HourEnumeration
        Get
            Return _format24Hour
        End Get
        Set(ByVal value As TimeFormat24HourEnumeration)
            _format24Hour = value
        End Set
    End Property

    ''' <summary>
    ''' Shown as checkboxes, so several faces can be on at once; SelectedClockFaceArray reads the
    ''' value as bit flags, one bit per label in this order.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("Standard", "Minimal", "Roman Numeral", "No Minute Ticks")> _
    Public Property ClockFace() As TellingTimeClockFaceEnumerations
        Get
            Return _clockFace
        End Get
        Set(ByVal value As TellingTimeClockFaceEnumerations)
            _clockFace = value
        End Set
    End Property

    ''' <summary>
    ''' The validator keeps values between 50 and 400; the field default of 140 lies inside that
    ''' range.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 50, 400)> _
    Public Property ClockDiameter() As Integer
        Get
            Return _clockDiameter
        End Get
        Set(ByVal value As Integer)
            _clockDiameter = value
        End Set
    End Property

#End Region

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim InitialPE As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim PE As VisualHint.SmartPropertyGrid.PropertyEnumerator

        '   Get initial group
        InitialPE = GetInitialProperties(propGrid)

        '   Add the property
        PE = propGrid.AppendProperty(InitialPE, PropertyIdEnumeration.RadioButton, "Conversion", Me, "Conversion", "")
        With PE
            .Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Property.Value.Look = New PropertyRadioButtonLook
            ' Row height scales with the number of labels, so the Increments list is six rows tall
            ' and Clock Type two.
            .Property.HeightMultiplier = .Property.Value.GetDisplayedValues.Length
            ' Conversion, format and face are tagged ExerciseSetUpdate, whose override here only
            ' reruns SetOptions, so existing times are kept.
            .Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            .Property.Comment = "Sets the direction for time conversion."
        End With

        PE = propGrid.AppendProperty(InitialPE, PropertyIdEnumeration.RadioButton, "Increments", Me, "Increments", "")
        With PE
            .Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Property.Value.Look = New PropertyRadioButtonLook
            .Property.HeightMultiplier = .Property.Value.GetDisplayedValues.Length
            ' Increments and Clock Type change which times can be drawn, so they are tagged
            ' ExerciseSetGenerate, the path that draws new times.
            .Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            .Property.Comment = "Sets the increments for the generated time."

        End With

        PE = propGrid.AppendProperty(InitialPE, PropertyIdEnumeration.RadioButton, "Clock Type", Me, "ClockType", "")
        With PE
            .Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Property.Value.Look = New PropertyRadioButtonLook
            .Property.HeightMultiplier = .Property.Value.GetDisplayedValues.Length
            .Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            .Property.Comment = "Sets the clock type."
        End With

        PE = propGrid.AppendProperty(InitialPE, PropertyIdEnumeration.RadioButton, "24 Hour Clock Format", Me, "Format24Hour", "")
        With PE
            .Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            .Property.Value.Look = New PropertyRadioButtonLook
            .Property.HeightMultiplier = .Property.Value.GetDisplayedValues.Length
            .Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            .Property.Comment = "Sets the the format for 24 hour time."
        End With

        PE = propGrid.AppendProperty(InitialPE, PropertyIdEnumeration.CheckBox, "Clock Face", Me, "ClockFace", "")
        With PE
            .Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            .Property.Value.Look = New PropertyCheckboxLook
            .Property.HeightMultiplier = .Property.Value.GetDisplayedValues.Length
            .Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            .Property.Comment = "Sets the style of clock face. NOTE: If no clock faces are selected, the activity will default to the standard clock face."
        End With

        PE = propGrid.AppendProperty(InitialPE, PropertyIdEnumeration.UpDownButton5, "Clock Diameter", Me, "ClockDiameter", "")
        With PE
            .Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' Diameter affects only layout; Refresh calls RefreshStructure, which applies it to
            ' every clock.
            .Property.Tag = PropertyTagEnumeration.DocumentRefresh
            .Property.Comment = "Sets the diameter of the clock in 100's of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 400."
        End With

        '   Finish this group
        GetFinalProperties(propGrid)
    End Sub
End Class
