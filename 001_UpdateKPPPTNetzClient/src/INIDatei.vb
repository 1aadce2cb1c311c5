Imports System.IO

''' <summary>
''' Liest und schreibt Werte einer Ini-Datei ([Abschnitt], Schlüssel=Wert). Abschnitte und
''' Schlüssel werden wie unter Windows ohne Beachtung der Groß-/Kleinschreibung gesucht.
''' </summary>
Public Class INIDatei
    Private ReadOnly strDatei As String

    Public Sub New(ByVal pDatei As String)
        strDatei = pDatei
    End Sub

    ''' <summary>
    ''' Liefert den Wert oder pStandard, wenn Abschnitt oder Schlüssel fehlen; wie bei
    ''' GetPrivateProfileString höchstens pGroesse - 1 Zeichen.
    ''' </summary>
    Public Function WertLesen(ByVal pAbschnitt As String, ByVal pSchluessel As String, ByVal pStandard As String, ByVal pGroesse As Integer) As String
        Dim Zeilen As List(Of String) = ZeilenLesen()
        Dim i As Integer = SchluesselSuchen(Zeilen, pAbschnitt, pSchluessel)
        WertLesen = If(i < 0, pStandard, Mid(Zeilen(i), InStr(Zeilen(i), "=") + 1).Trim())
        If Len(WertLesen) > pGroesse - 1 Then WertLesen = Left(WertLesen, pGroesse - 1)
    End Function

    ''' <summary>
    ''' Setzt den Wert; fehlen Schlüssel, Abschnitt oder Datei, werden sie angelegt.
    ''' </summary>
    Public Sub WertSchreiben(ByVal pAbschnitt As String, ByVal pSchluessel As String, ByVal pWert As String)
        Dim Zeilen As List(Of String) = ZeilenLesen()
        Dim i As Integer = SchluesselSuchen(Zeilen, pAbschnitt, pSchluessel)
        If i >= 0 Then
            Zeilen(i) = pSchluessel & "=" & pWert
        Else
            Dim iAbschnitt As Integer = Zeilen.FindIndex(Function(z) IstAbschnitt(z, pAbschnitt))
            If iAbschnitt < 0 Then
                Zeilen.Add("[" & pAbschnitt & "]")
                Zeilen.Add(pSchluessel & "=" & pWert)
            Else
                ' Neuer Schlüssel hinter der letzten Zeile des Abschnitts, die nicht leer ist
                Dim iEnde As Integer = iAbschnitt
                For j As Integer = iAbschnitt + 1 To Zeilen.Count - 1
                    If Zeilen(j).Trim().StartsWith("[") Then Exit For
                    If Zeilen(j).Trim() <> "" Then iEnde = j
                Next
                Zeilen.Insert(iEnde + 1, pSchluessel & "=" & pWert)
            End If
        End If
        File.WriteAllLines(strDatei, Zeilen)
    End Sub

    Private Function ZeilenLesen() As List(Of String)
        If Not File.Exists(strDatei) Then Return New List(Of String)
        Return File.ReadAllLines(strDatei).ToList()
    End Function

    Private Shared Function IstAbschnitt(ByVal pZeile As String, ByVal pAbschnitt As String) As Boolean
        Return String.Equals(pZeile.Trim(), "[" & pAbschnitt & "]", StringComparison.OrdinalIgnoreCase)
    End Function

    ' Index der Zeile "Schlüssel=Wert" im Abschnitt, sonst -1
    Private Shared Function SchluesselSuchen(ByVal Zeilen As List(Of String), ByVal pAbschnitt As String, ByVal pSchluessel As String) As Integer
        Dim bImAbschnitt As Boolean = False
        For i As Integer = 0 To Zeilen.Count - 1
            Dim z As String = Zeilen(i).Trim()
            If z.StartsWith("[") Then
                bImAbschnitt = IstAbschnitt(z, pAbschnitt)
            ElseIf bImAbschnitt AndAlso InStr(z, "=") > 0 AndAlso String.Equals(Left(z, InStr(z, "=") - 1).Trim(), pSchluessel, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function
End Class
