' Reads and writes values in Windows INI files through the kernel32 private-profile functions,
' with typed helpers built on raw string and integer access. Each getter and setter takes the
' section, key and file path. The collection helpers spread one value over numbered keys in its
' own section, plus keys giving the size. Set_OptionSetting and Get_OptionSetting walk an object's
' properties by reflection and store each supported one under the "Setting" section, keyed by
' property name, so a file written by the first can be loaded back by the second.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Text

Public Class IniUtil
    ''' <summary>
    ''' Declared with the Unicode character set, so the wide-character entry point is bound; every
    ''' setter here ignores the returned success flag.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Unicode)> _
    Public Shared Function WritePrivateProfileString( _
            ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpString As String, _
            ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Copies the value, or lpDefault when the key is missing, into lpReturnedString, at most nSize
    ''' characters including the terminator.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Unicode)> _
    Public Shared Function GetPrivateProfileString( _
            ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As StringBuilder, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Returns the key's value parsed as an integer, or nDefault when the key is missing.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Unicode)> _
    Public Shared Function GetPrivateProfileInt( _
            ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal nDefault As Integer, _
            ByVal lpFileName As String) As Integer
    End Function

    Public Shared Sub SetString(ByVal sApp As String, ByVal sKey As String, ByVal sString As String, ByVal sPath As String)
        WritePrivateProfileString(sApp, sKey, sString, sPath)
    End Sub

    Public Shared Sub SetInteger(ByVal sApp As String, ByVal sKey As String, ByVal iInt As Integer, ByVal sPath As String)
        WritePrivateProfileString(sApp, sKey, iInt.ToString(), sPath)
    End Sub

    Public Shared Sub SetBoolean(ByVal sApp As String, ByVal sKey As String, ByVal bBol As Boolean, ByVal sPath As String)
        ' Boolean.ToString writes "True" or "False", which GetBoolean later reads back as text.
        WritePrivateProfileString(sApp, sKey, bBol.ToString(), sPath)
    End Sub

    ''' <summary>
    ''' Stores the array as keys "0", "1", ... plus "Count", which holds the last index rather than
    ''' the length: for three items Count is 2, and for an empty array it is -1, so GetBooleanArray
    ''' then returns Nothing.
    ''' </summary>
    Public Shared Sub SetBooleanArray(ByVal sApp As String, ByVal bBoolean As Boolean(), ByVal sPath As String)
        Dim iCnt As Integer

        ' A null key deletes the whole section first, so entries left over from a longer earlier
        ' array do not survive; a Nothing array leaves the section absent, and reading it back
        ' gives Nothing.
        SetString(sApp, Nothing, Nothing, sPath)
        If (bBoolean Is Nothing) Then
            Return
        End If

        SetInteger(sApp, "Count", bBoolean.Length - 1, sPath)
        For iCnt = 0 To bBoolean.Length - 1 Step 1
            SetBoolean(sApp, iCnt, bBoolean(iCnt), sPath)
        Next iCnt
    End Sub

    Public Shared Sub SetStringArray(ByVal sApp As String, ByVal sString As String(), ByVal sPath As String)
        Dim iCnt As Integer

        SetString(sApp, Nothing, Nothing, sPath)
        If (sString Is Nothing) Then
            Return
        End If

        SetInteger(sApp, "Count", sString.Length - 1, sPath)
        For iCnt = 0 To sString.Length - 1 Step 1
            SetString(sApp, iCnt, sString(iCnt), sPath)
        Next iCnt
    End Sub

    ''' <summary>
    ''' Same layout as SetStringArray: the section is cleared, Count is set to the last index, and
    ''' items are keyed by index.
    ''' </summary>
    Public Shared Sub SetListString(ByVal sApp As String, ByVal lString As List(Of String), ByVal sPath As String)
        Dim iCnt As Integer

        SetString(sApp, Nothing, Nothing, sPath)
        If (lString Is Nothing) Then
            Return
        End If

        SetInteger(sApp, "Count", lString.Count - 1, sPath)
        For iCnt = 0 To lString.Count - 1 Step 1
            SetString(sApp, iCnt, lString(iCnt), sPath)
        Next iCnt
    End Sub

    Public Shared Sub SetListInteger(ByVal sApp As String, ByVal lInteger As List(Of Integer), ByVal sPath As String)
        Dim iCnt As Integer

        SetString(sApp, Nothing, Nothing, sPath)
        If (lInteger Is Nothing) Then
            Return
        End If

        SetInteger(sApp, "Count", lInteger.Count - 1, sPath)
        For iCnt = 0 To lInteger.Count - 1 Step 1
            SetInteger(sApp, iCnt, lInteger(iCnt), sPath)
        Next iCnt
    End Sub

    ''' <summary>
    ''' aList must be two-dimensional. Its lengths are stored under "X" and "Y" as real lengths,
    ''' unlike the Count keys, and each cell is stored as text under an "x,y" key, so a 2 by 3 array
    ''' yields keys "0,0" through "1,2". The section is not cleared first.
    ''' </summary>
    Public Shared Sub SetArray2(ByVal sApp As String, ByVal aList As Array, ByVal sPath As String)
        Dim iCntX As Integer
        Dim iCntY As Integer
        Dim iLengthX As Integer
        Dim iLengthY As Integer

        iLengthX = aList.GetLength(0)
        iLengthY = aList.GetLength(1)
        SetInteger(sApp, "X", iLengthX, sPath)
        SetInteger(sApp, "Y", iLengthY, sPath)
        If ((iLengthX > -1) And (iLengthY > -1)) Then
            For iCntX = 0 To iLengthX - 1 Step 1
                For iCntY = 0 To iLengthY - 1 Step 1
                    SetString(sApp, iCntX & "," & iCntY, aList.GetValue(iCntX, iCntY).ToString(), sPath)
                Next iCntY
            Next iCntX
        End If
    End Sub

    ''' <summary>
    ''' Writes each entry as a pair of keys "n:Key" and "n:Val", numbered in the enumerator's order,
    ''' with Count again holding the last index; the section is cleared first, as for arrays.
    ''' </summary>
    Public Shared Sub SetHashtable(ByVal sApp As String, ByVal hList As Hashtable, ByVal sPath As String)
        Dim deHash As DictionaryEntry
        Dim ideEnumerator As IDictionaryEnumerator
        Dim iCnt As Integer = 0

        SetString(sApp, Nothing, Nothing, sPath)
        If (hList Is Nothing) Then
            Return
        End If

        SetInteger(sApp, "Count", hList.Count - 1, sPath)
        ideEnumerator = hList.GetEnumerator()
        While (ideEnumerator.MoveNext())
            deHash = ideEnumerator.Current
            SetString(sApp, iCnt & ":Key", CheckUtil.IsNothingEx(deHash.Key, String.Empty), sPath)
            SetString(sApp, iCnt & ":Val", CheckUtil.IsNothingEx(deHash.Value, String.Empty), sPath)
            iCnt = iCnt + 1
        End While
    End Sub

    ''' <summary>
    ''' Writes the red, green and blue components as "R,G,B", e.g. "255,128,0"; alpha is not stored,
    ''' so GetColor returns a fully opaque color.
    ''' </summary>
    Public Shared Sub SetColor(ByVal sApp As String, ByVal sKey As String, ByVal cColor As Color, ByVal sPath As String)
        Dim sColor As String

        sColor = cColor.R & "," & cColor.G & "," & cColor.B
        SetString(sApp, sKey, sColor, sPath)
    End Sub

    Public Shared Function GetString(ByVal sApp As String, ByVal sKey As String, _
                                     ByVal sDefault As String, ByVal sPath As String) As String
        Dim sResult As String
        Dim sbSpec As New StringBuilder

        ' The 255-character buffer caps the length of any value read; longer text comes back
        ' truncated to fit.
        sbSpec.Capacity = 255
        GetPrivateProfileString(sApp, sKey, sDefault, sbSpec, sbSpec.Capacity, sPath)
        sResult = sbSpec.ToString()

        Return sResult
    End Function

    Public Shared Function GetInteger(ByVal sApp As String, ByVal sKey As String, _
                                      ByVal iDefault As Integer, ByVal sPath As String) As Integer
        Dim iResult As Integer

        ' The array and list readers pass -1 as the default, so an absent Count or size key reads
        ' as no data.
        iResult = GetPrivateProfileInt(sApp, sKey, iDefault, sPath)

        Return iResult
    End Function

    Public Shared Function GetBoolean(ByVal sApp As String, ByVal sKey As String, _
                                      ByVal bDefault As Boolean, ByVal sPath As String) As Boolean
        Dim bResult As Boolean

        ' The key's text, or an empty string when the key is missing, is handed together with
        ' bDefault to CheckUtil.IsBooleanEx to produce the result.
        bResult = CheckUtil.IsBooleanEx(GetString(sApp, sKey, "", sPath), bDefault)

        Return bResult
    End Function

    Public Shared Function GetStringArray(ByVal sApp As String, ByVal sPath As String) As String()
        Dim iCnt As Integer
        Dim iSize As Integer
        Dim sResult As String() = Nothing

        ' Count holds the last index, so ReDim with it gives Count + 1 elements; a missing Count,
        ' or one of -1, yields Nothing rather than an empty array.
        iSize = GetInteger(sApp, "Count", -1, sPath)
        If (iSize > -1) Then
            ReDim sResult(iSize)
            For iCnt = 0 To sResult.Length - 1 Step 1
                sResult(iCnt) = GetString(sApp, iCnt, "", sPath)
            Next iCnt
        End If
        Return sResult
    End Function

    Public Shared Function GetBooleanArray(ByVal sApp As String, ByVal sPath As String) As Boolean()
        Dim iCnt As Integer
        Dim iSize As Integer
        Dim bResult As Boolean() = Nothing

        iSize = GetInteger(sApp, "Count", -1, sPath)
        If (iSize > -1) Then
            ReDim bResult(iSize)
            For iCnt = 0 To bResult.Length - 1 Step 1
                bResult(iCnt) = GetBoolean(sApp, iCnt, False, sPath)
            Next iCnt
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Unlike the array readers, this returns an empty list instead of Nothing when Count is
    ''' missing or -1; the loop runs up to Count inclusive.
    ''' </summary>
    Public Shared Function GetListString(ByVal sApp As String, ByVal sPath As String) As List(Of String)
        Dim iCnt As Integer
        Dim iSize As Integer
        Dim lResult As New List(Of String)

        iSize = GetInteger(sApp, "Count", -1, sPath)
        If (iSize > -1) Then
            For iCnt = 0 To iSize Step 1
                lResult.Add(GetString(sApp, iCnt, "", sPath))
            Next iCnt
        End If
        Return lResult
    End Function

    Public Shared Function GetListInteger(ByVal sApp As String, ByVal sPath As String) As List(Of Integer)
        Dim iCnt As Integer
        Dim iSize As Integer
        Dim lResult As New List(Of Integer)

        iSize = GetInteger(sApp, "Count", -1, sPath)
        If (iSize > -1) Then
            For iCnt = 0 To iSize Step 1
                lResult.Add(GetInteger(sApp, iCnt, 0, sPath))
            Next iCnt
        End If
        Return lResult
    End Function

    ''' <summary>
    ''' Rebuilds the array written by SetArray2 as a String array, whatever element type was saved,
    ''' since every cell was stored as text; returns Nothing if either size key is missing.
    ''' </summary>
    Public Shared Function GetArray2(ByVal sApp As String, ByVal sPath As String) As Array
        Dim iCntX As Integer
        Dim iCntY As Integer
        Dim iSizeX As Integer
        Dim iSizeY As Integer
        Dim aResult As Array

        iSizeX = GetInteger(sApp, "X", -1, sPath)
        iSizeY = GetInteger(sApp, "Y", -1, sPath)
        aResult = Nothing
        If ((iSizeX > -1) And (iSizeY > -1)) Then
            aResult = Array.CreateInstance(GetType(System.String), iSizeX, iSizeY)
            For iCntX = 0 To iSizeX - 1 Step 1
                For iCntY = 0 To iSizeY - 1 Step 1
                    aResult.SetValue(GetString(sApp, iCntX & "," & iCntY, "", sPath), iCntX, iCntY)
                Next iCntY
            Next iCntX
        End If
        Return aResult
    End Function

    ''' <summary>
    ''' Rebuilds a table written by SetHashtable with string keys and values; if two entries read
    ''' back the same key, the later index overwrites the earlier one, and a missing pair adds an
    ''' empty-string key.
    ''' </summary>
    Public Shared Function GetHashtable(ByVal sApp As String, ByVal sPath As String) As Hashtable
        Dim iCnt As Integer
        Dim iSize As Integer
        Dim sKey As String
        Dim sVal As String
        Dim hResult As New Hashtable

        iSize = GetInteger(sApp, "Count", -1, sPath)
        If (iSize > -1) Then
            For iCnt = 0 To iSize Step 1
                sKey = GetString(sApp, iCnt & ":Key", "", sPath)
                sVal = GetString(sApp, iCnt & ":Val", "", sPath)
                hResult(sKey) = sVal
            Next iCnt
        End If
        Return hResult
    End Function

    Public Shared Function GetColor(ByVal sApp As String, ByVal sKey As String, _
                                    ByVal cDefault As Color, ByVal sPath As String) As Color
        Dim sColor As String
        Dim arrColor As String()

        ' A missing key yields an empty string, which CInt cannot convert. That, fewer than three
        ' parts, non-numeric parts, or a component outside 0 to 255 all end in the Catch and
        ' return cDefault.
        Try
            sColor = GetString(sApp, sKey, "", sPath)
            arrColor = Split(sColor, ",")

            Return Color.FromArgb(CInt(arrColor(0)), CInt(arrColor(1)), CInt(arrColor(2)))
        Catch ex As Exception
            Return cDefault
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored path only when a file exists there; otherwise sDefault is returned
    ''' without checking that it exists.
    ''' </summary>
    Public Shared Function GetFilePath(ByVal sApp As String, ByVal sKey As String, _
                                       ByVal sDefault As String, ByVal sPath As String) As String
        Dim sResult As String

        sResult = GetString(sApp, sKey, sDefault, sPath)
        If (My.Computer.FileSystem.FileExists(sResult) = True) Then
            Return sResult
        End If

        Return sDefault
    End Function

    ''' <summary>
    ''' Loads the object's properties, static and non-public ones included, from the "Setting"
    ''' section, one key per property name. Each property's current value is passed as the default,
    ''' so a missing key leaves that property unchanged.
    ''' </summary>
    Public Shared Sub Get_OptionSetting(ByRef oClass As Object, ByVal sPath As String)
        Dim pAClass As Reflection.PropertyInfo
        Dim sType As String
        Dim iInt As Integer
        Dim lLng As Long
        Dim bBol As Boolean
        Dim sStr As String
        Dim cCol As Color

        If (oClass Is Nothing) Then
            Return
        End If

        For Each pAClass In oClass.GetType().GetProperties(
            Reflection.BindingFlags.Instance Or
            Reflection.BindingFlags.Static Or
            Reflection.BindingFlags.Public Or
            Reflection.BindingFlags.NonPublic)
            ' Special-name and read-only properties are skipped.
            If (pAClass.IsSpecialName = False) AndAlso pAClass.CanWrite Then
                ' Dispatch is on the type's short name; properties of any other type are ignored.
                sType = pAClass.PropertyType.Name
                If (sType = "Int32") Then
                    iInt = GetInteger("Setting", pAClass.Name, _
                                      CInt(pAClass.GetValue(oClass, Nothing)), sPath)
                    pAClass.SetValue(oClass, iInt, Nothing)
                ElseIf (sType = "Int64") Then
                    ' Read as text, so values beyond the Int32 range come back; text that is no
                    ' number keeps the current value.
                    If Long.TryParse(GetString("Setting", pAClass.Name, "", sPath), lLng) Then pAClass.SetValue(oClass, lLng, Nothing)
                ElseIf (sType = "Boolean") Then
                    bBol = GetBoolean("Setting", pAClass.Name, _
                                      CBool(pAClass.GetValue(oClass, Nothing)), sPath)
                    pAClass.SetValue(oClass, bBol, Nothing)
                ElseIf (sType = "String") Then
                    sStr = GetString("Setting", pAClass.Name, _
                                     CStr(pAClass.GetValue(oClass, Nothing)), sPath)
                    pAClass.SetValue(oClass, sStr, Nothing)
                ElseIf (sType = "Color") Then
                    ' GetColor falls back to the current color when the stored text does not
                    ' parse.
                    cCol = GetColor("Setting", pAClass.Name, _
                                    CType(pAClass.GetValue(oClass, Nothing), Color), sPath)
                    pAClass.SetValue(oClass, cCol, Nothing)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the same supported property types under "Setting" in the text forms the loader
    ''' expects. Both integer types are written as plain text, so Int32 reads back through
    ''' GetPrivateProfileInt and Int64 through Long.TryParse.
    ''' </summary>
    Public Shared Sub Set_OptionSetting(ByVal oClass As Object, ByVal sPath As String)
        Dim pAClass As Reflection.PropertyInfo
        Dim sType As String

        If (oClass Is Nothing) Then
            Return
        End If

        For Each pAClass In oClass.GetType().GetProperties(
            Reflection.BindingFlags.Instance Or
            Reflection.BindingFlags.Static Or
            Reflection.BindingFlags.Public Or
            Reflection.BindingFlags.NonPublic)
            ' There is no CanWrite check here, so read-only properties are saved too, although
            ' Get_OptionSetting skips them when loading.
            If (pAClass.IsSpecialName = False) Then
                sType = pAClass.PropertyType.Name
                If (sType = "Int32" OrElse sType = "Int64") Then
                    SetString("Setting", pAClass.Name, CStr(pAClass.GetValue(oClass, Nothing)), sPath)
                ElseIf (sType = "Boolean") Then
                    SetBoolean("Setting", pAClass.Name, CBool(pAClass.GetValue(oClass, Nothing)), sPath)
                ElseIf (sType = "String") Then
                    SetString("Setting", pAClass.Name, CStr(pAClass.GetValue(oClass, Nothing)), sPath)
                ElseIf (sType = "Color") Then
                    SetColor("Setting", pAClass.Name, CType(pAClass.GetValue(oClass, Nothing), Color), sPath)
                End If
            End If
        Next
    End Sub

End Class
