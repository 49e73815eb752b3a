' Turns a formatted number string into a list of per-character entries, each labelled with its
' place value in words, such as "3 hundreds". PlaceValueDigitizedNumber owns the ordered list and
' refills it on each NumberToDigits call. Digit holds one character, whether it counted as a
' digit, its place-value phrase and a Selected flag used for display. Both types copy themselves
' through Clone so that a copy can change its selection without touching the original.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio.MyCollections

Public Class PlaceValueDigitizedNumber
    Implements ICloneable

#Region "Private Field Declarations"

    ''' <summary>
    ''' The list of digits, kept in left-to-right order. The Digits property hands out this same
    ''' instance, so callers read and change it in place.
    ''' </summary>
    Private _digits As TCollection(Of Digit) = New TCollection(Of Digit)()

#End Region

#Region "Property Procedures"

    Public ReadOnly Property Digits() As TCollection(Of Digit)
        Get
            Return (_digits)
        End Get
    End Property

#End Region

#Region "Public Functions and Subs"

    ''' <summary>
    ''' Walks formattedValue from its last character to its first, so the place counter starts at
    ''' the smallest decimal place and grows toward the left. Only characters accepted by IsNumeric
    ''' advance the counter, so group and decimal separators keep their position in the list without
    ''' using up a place. Example: "1,234.56" with decimalPlaces 2 starts placeScale at 3 and yields
    ''' 6 hundredths, 5 tenths, '.', 4 ones, 3 tens, ',', 2 hundreds, "1 thousand". The
    ''' decimalPlaces argument is returned unchanged.
    ''' </summary>
    Public Function NumberToDigits(ByVal formattedValue As String, ByVal decimalPlaces As Integer) As Integer
        Dim newDigit As Digit
        Dim digitList As TCollection(Of Digit) = New TCollection(Of Digit)()
        Dim i As Integer = -1
        Dim strValue As String = String.Empty

        ' Scale 5 is the ones place, so each decimal place moves the first character one step to
        ' the right of it. Example: 2 decimals gives 3, which is hundredths. Only scales 0 to 17
        ' have a phrase, so a character outside that range keeps PlaceValue unset.
        Dim placeScale As Integer = 5 - decimalPlaces

        ' Any earlier digits are discarded, so the list reflects only the new string.
        Digits.Clear()

        For i = formattedValue.Length - 1 To 0 Step -1
            newDigit = New Digit()
            strValue = formattedValue.Substring(i, 1)
            newDigit.StringValue = strValue
            If IsNumeric(strValue) Then
                newDigit.NumericValue = True
                Select Case placeScale
                    Case 0
                        ' CType(1, String) is "1", which takes the singular wording. Every other
                        ' digit, zero included, takes the plural.
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 hundred thousandth"
                        Else
                            newDigit.PlaceValue = strValue & " hundred thousandths"
                        End If
                    Case 1
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 ten thousandth"
                        Else
                            newDigit.PlaceValue = strValue & " ten thousandths"
                        End If
                    Case 2
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 thousandth"
                        Else
                            newDigit.PlaceValue = strValue & " thousandths"
                        End If
                    Case 3
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 hundredth"
                        Else
                            newDigit.PlaceValue = strValue & " hundredths"
                        End If
                    Case 4
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 tenth"
                        Else
                            newDigit.PlaceValue = strValue & " tenths"
                        End If
                    Case 5
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 one"
                        Else
                            newDigit.PlaceValue = strValue & " ones"
                        End If
                    Case 6
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 ten"
                        Else
                            newDigit.PlaceValue = strValue & " tens"
                        End If
                    Case 7
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 hundred"
                        Else
                            newDigit.PlaceValue = strValue & " hundreds"
                        End If
                    Case 8
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 thousand"
                        Else
                            newDigit.PlaceValue = strValue & " thousands"
                        End If
                    Case 9
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 ten thousand"
                        Else
                            newDigit.PlaceValue = strValue & " ten thousands"
                        End If
                    Case 10
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 hundred thousand"
                        Else
                            newDigit.PlaceValue = strValue & " hundred thousands"
                        End If
                    Case 11
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 million"
                        Else
                            newDigit.PlaceValue = strValue & " millions"
                        End If
                    Case 12
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 ten million"
                        Else
                            newDigit.PlaceValue = strValue & " ten millions"
                        End If
                    Case 13
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 hundred million"
                        Else
                            newDigit.PlaceValue = strValue & " hundred millions"
                        End If
                    Case 14
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 billion"
                        Else
                            newDigit.PlaceValue = strValue & " billions"
                        End If
                    Case 15
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 ten billion"
                        Else
                            newDigit.PlaceValue = strValue & " ten billions"
                        End If
                    Case 16
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 hundred billion"
                        Else
                            newDigit.PlaceValue = strValue & " hundred billions"
                        End If
                    Case 17
                        If strValue = CType(1, String) Then
                            newDigit.PlaceValue = "1 trillion"
                        Else
                            newDigit.PlaceValue = strValue & " trillions"
                        End If
                End Select
                ' The counter moves only after a numeric character, so separators take up no
                ' place.
                placeScale += 1
            End If
            ' Non-numeric characters are still kept, with NumericValue False, so the list can
            ' redraw the whole formatted string.
            digitList.Add(newDigit)
        Next

        ' digitList was filled right to left. Reading it backwards restores the reading order of
        ' the string, and a clone of each entry is added.
        For i = digitList.Count - 1 To 0 Step -1
            Digits.Add(CType(digitList.Item(i).Clone(), Digit))
        Next

        Return (decimalPlaces)
    End Function

    ''' <summary>
    ''' Empties the digit list. Nothing else in the object is reset.
    ''' </summary>
    Public Sub Clear()
        Digits.Clear()
    End Sub

    ' Implements the ICloneable.Clone(). Makes a proper copy of the PlaceValueDigitizedNumber object.
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Copy this object_s bit-wise fields. This will copy all value types (Boolean, Char, Int32, etc.)
        ' as well as the references to all reference types (String, Object, etc.).
        Dim clonedObject As PlaceValueDigitizedNumber
        clonedObject = CType(Me.MemberwiseClone(), PlaceValueDigitizedNumber)

        ' Since the references copied above still point to this object's references, we must clone any
        ' reference type fields ourselves. We need to clone a field only if we don't want the reference
        ' copied in MemberwiseClone() to point to the *same* instance as referenced by this object.
        clonedObject._digits = CType(Me._digits.Clone(), TCollection(Of Digit))

        ' Return the new, cloned PlaceValueDigitizedNumber instance
        Return clonedObject
    End Function

#End Region

End Class

''' <summary>
''' One character of a digitized number, together with its place-value phrase and display state.
''' </summary>
Public Class Digit
    Implements ICloneable

#Region "Private Field Declarations"

    Private _stringValue As String
    Private _placeValue As String
    ''' <summary>
    ''' True only when the character passed IsNumeric in NumberToDigits. Only such entries get a
    ''' PlaceValue and can be chosen as the asked-about digit.
    ''' </summary>
    Private _numericValue As Boolean
    ''' <summary>
    ''' Display-only flag. At most one digit is marked at a time by the value set, and the exercise
    ''' underlines it.
    ''' </summary>
    Private _selected As Boolean

#End Region

#Region "Property Procedures (data)"

    Public Property StringValue() As String
        Get
            Return (_stringValue)
        End Get
        Set(ByVal Value As String)
            _stringValue = Value
        End Set
    End Property

    Public Property PlaceValue() As String
        Get
            Return (_placeValue)
        End Get
        Set(ByVal Value As String)
            _placeValue = Value
        End Set
    End Property

    Public Property NumericValue() As Boolean
        Get
            Return (_numericValue)
        End Get
        Set(ByVal Value As Boolean)
            _numericValue = Value
        End Set
    End Property

#End Region

#Region "Property Procedures (display)"

    Public Property Selected() As Boolean
        Get
            Return (_selected)
        End Get
        Set(ByVal Value As Boolean)
            _selected = Value
        End Set
    End Property

#End Region

#Region "Public Functions and Subs"

    ''' <summary>
    ''' A member-wise copy is enough here because the fields are only strings, which are immutable,
    ''' and Booleans.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedDigit As Digit

        clonedDigit = CType(Me.MemberwiseClone(), Digit)

        Return (clonedDigit)
    End Function

#End Region

End Class
