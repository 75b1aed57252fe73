' A WPF combo box that lists the names of the NombreMesCompletoE enumeration as plain string
' items, with the first one selected and typing turned off. Callers read or set the selection in
' two ways: as an enum value through ZValorToCampoEnumerado, or as text through
' ZValorToCadenaSelectedValue. Both work on the same Items list, which the constructor fills once.
' The ZFindString and ZFindStringExact pairs search that list without regard to case and return an
' item index, or -1 when nothing matches.
Imports System.Windows.Controls

Namespace Util.Conversiones

Public Class ComboBoxMesesAño
    Inherits ComboBox

    ''' <summary>
    ''' The list is filled during construction, so it is ready before any binding or caller reads
    ''' the selection properties.
    ''' </summary>
    Public Sub New()

        Call InicializarElComponente()

    End Sub

    Private Sub InicializarElComponente()
        Dim itemEnumerador As NombreMesCompletoE
        Dim arrayNombresOpcionesEnum() As String
        '
        Me.Items.Clear()
        ' itemEnumerador only supplies the enum type, and its value plays no part. Enum.GetNames
        ' returns the names ordered by their underlying values, so item order and index 0 follow
        ' the enum's values.
        arrayNombresOpcionesEnum = [Enum].GetNames(itemEnumerador.GetType())
        For Each nombreOpCionEnum As String In arrayNombresOpcionesEnum
            Me.AddText(nombreOpCionEnum)
        Next

        Me.SelectedIndex = 0    'seleccionamos el primer elemento del cmb

        ' Because the box is not editable, the user can only pick listed names, which keeps
        ' SelectedItem parseable by the enum getter.
        Me.IsEditable = False

    End Sub


    ''' <summary>
    ''' Nombre del campo que muestra la lista; uc_controlprincipal.xaml lo fija a Nombre_Mes_Largo.
    ''' </summary>
    Public Property ZCampoStringSoloLectura As String

    Public Property ZValorToCampoEnumerado As NombreMesCompletoE
        Get
            Dim textoEnMinusculasOption As String
            Dim itemEnumerado As NombreMesCompletoE
            '
            textoEnMinusculasOption = CStr(Me.SelectedItem)
            ' A cleared selection (SelectedIndex -1) gives Nothing here and maps to None instead
            ' of reaching Enum.Parse.
            If textoEnMinusculasOption Is Nothing Then
                Return NombreMesCompletoE.None
            End If
            ' This Enum.Parse overload compares case-sensitively. It succeeds because the items
            ' came from Enum.GetNames, but text that other code adds to Items and that is not an
            ' enum name would throw here.
            itemEnumerado = [Enum].Parse(itemEnumerado.GetType(), textoEnMinusculasOption)
            Return itemEnumerado
        End Get

        Set(value As NombreMesCompletoE)
            Dim textoenMay As String
            textoenMay = value.ToString()
            ' The items are the enum names as strings, so the value's ToString form is the object
            ' to select in the list.
            Me.SelectedItem = textoenMay
        End Set
    End Property

    Public Property ZValorToCadenaSelectedValue() As String
        Get
            ' Without a SelectedValuePath, SelectedValue is the selected item itself, which here
            ' is the name string.
            Return CStr(Me.SelectedValue)
        End Get
        Set(ByVal Value As String)
            Dim indice As Integer
            Dim existe As Boolean
            Dim textoEnMinusculas As String

            ' Null or blank text is ignored and the current selection is kept.
            If (Not String.IsNullOrWhiteSpace(Value)) Then
                ' The search is skipped when the current value already matches regardless of case,
                ' so setting the same text again leaves the selection as it is.
                If (Me.SelectedValue Is Nothing) OrElse Not ((Me.SelectedValue.ToString.ToLower = Value.ToLower)) Then
                    existe = False
                    ' This is a linear search that ignores case. After Exit For, indice still
                    ' holds the matching position, which is why it is used below. Example: Value
                    ' "marzo" against an item "Marzo" compares "marzo" with "marzo" and selects
                    ' that item's index.
                    For indice = 0 To Me.Items.Count - 1
                        textoEnMinusculas = CStr(Items.Item(indice))
                        If (textoEnMinusculas.ToString.ToLower = Value.ToLower) Then
                            existe = True
                            Exit For
                        End If
                    Next

                    If existe Then
                        Me.SelectedIndex = indice
                    Else
                        ' Text that matches no item clears the selection, after which the enum
                        ' getter returns None.
                        Me.SelectedIndex = -1
                    End If
                End If
            End If

        End Set
    End Property

    Public Function ZFindString(ByVal paramTextoBuscado As String) As Integer
        Return ZFindString(paramTextoBuscado, 0)
    End Function

    Public Function ZFindString(ByVal paramTextoBuscado As String, ByVal paramStartIndex As Integer) As Integer

        ' Both range checks run before the blank-text check, so on an empty list every call
        ' throws, even with a start of 0.
        If (paramStartIndex < 0) Then Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es menor que -1")
        If (paramStartIndex >= Me.Items.Count()) Then Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es igual o mayor que el numero de elementos de la colección")

        Dim indice As Integer
        Dim resultado As Integer

        indice = 0
        resultado = -1

        ' Blank search text returns 0 rather than -1, so a caller cannot tell it apart from a
        ' match at the first item.
        If String.IsNullOrWhiteSpace(paramTextoBuscado) Then
            Return 0
        End If

        Dim textoEnMinusculas As String
        Dim textoBuscadoEnMinusculas As String
        Dim existe As Boolean
        Dim posEncontrada As Integer


        textoEnMinusculas = Nothing
        textoBuscadoEnMinusculas = paramTextoBuscado.ToLower()
        existe = False
        ' This is a substring match that ignores case: the first item from paramStartIndex whose
        ' lowercase text contains the lowercase search text wins. Example: with items Enero and
        ' Febrero and the search "ERO" from 0, "enero".IndexOf("ero") is 2, not -1, so 0 is
        ' returned; starting from 1 it returns 1.
        For indice = paramStartIndex To Me.Items.Count - 1
            textoEnMinusculas = (Me.Items(indice).ToString.ToLower)
            posEncontrada = textoEnMinusculas.IndexOf(textoBuscadoEnMinusculas)
            If (posEncontrada <> -1) Then
                existe = True
                resultado = indice
                Exit For
            End If
        Next

        If (existe = False) Then
            resultado = -1
        End If

        Return resultado
    End Function

    Public Function ZFindStringExact(ByVal paramTextoBuscado As String) As Integer
        Return ZFindStringExact(paramTextoBuscado, 0)

    End Function
    Public Function ZFindStringExact(ByVal paramTextoBuscado As String, ByVal paramStartIndex As Integer) As Integer

        If (paramStartIndex < 0) Then Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es menor que -1")
        If (paramStartIndex >= Me.Items.Count()) Then Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es igual o mayor que el numero de elementos de la colección")

        Dim indice As Integer
        Dim resultado As Integer
        indice = 0
        ' resultado starts at 0, and that is what a blank search text returns.
        resultado = 0


        Dim textoEnMinusculas As String
        Dim textoBuscadoEnMinusculas As String
        Dim existe As Boolean

        existe = False
        If (Not String.IsNullOrWhiteSpace(paramTextoBuscado)) Then
            textoBuscadoEnMinusculas = paramTextoBuscado.ToLower
            For indice = paramStartIndex To Me.Items.Count - 1
                textoEnMinusculas = (Me.Items(indice).ToString.ToLower)
                ' Both sides are compared as whole strings after lowercasing, so "enero" matches
                ' Enero but "ene" does not; when nothing matches the result is -1.
                If String.Equals(textoEnMinusculas, textoBuscadoEnMinusculas) Then
                    existe = True
                    resultado = indice
                    Exit For
                End If
            Next

            If (existe = False) Then
                resultado = -1
            End If
        End If
        Return resultado
    End Function

End Class
End Namespace
