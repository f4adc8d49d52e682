Option Compare Text
Option Explicit On
Option Infer Off
Option Strict On
Imports System
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
''' <summary>
''' Thin wrapper over the kernel32 profile functions. Every call goes to the file named at
''' construction, so nothing is held in this object between calls.
''' </summary>
<ComVisible(False)> Public Class IniFile
#Region "Private Variables and Defintions"

	' This constant defines the maximum length for < Section > and < Entry >.
	' Calls to WritePrivateProfileString() with longer values will fail. Calls to 
	' GetPrivateProfileString() can omit the declaration and override this value,
	' just pass the desired length as parameter.
	Private Const BufferSize As Integer = 256

	' These two conststants define the name of the entries for a call to 
	' WritePrivateProfileString() to delete a section or an entry.
	Private Const DeleteSectionValue As String = Nothing
	''' <summary>
	''' Nothing here reaches the API as a NULL pointer, which the profile functions read as "delete"
	''' rather than "write an empty value".
	''' </summary>
	Private Const DeleteEntry As String = Nothing

	' Private member that holds the filename of the INI file.
	Private strFilename As String

	' These are the declarations for the API function used.
	Private Declare Auto Function GetPrivateProfileString Lib "kernel32.dll" (
		ByVal lpApplicationName As String,
		ByVal lpKeyName As String,
		ByVal lpDefault As String,
		ByVal lpReturnedString As StringBuilder,
		ByVal nSize As Integer,
		ByVal lpFileName As String) As Integer

	Private Declare Auto Function WritePrivateProfileString Lib "kernel32.dll" (
		ByVal lpApplicationName As String,
		<MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String,
		<MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String,
		ByVal lpFileName As String) As Boolean

	Private Declare Auto Function GetPrivateProfileInt Lib "kernel32.dll" (
		ByVal lpApplicationName As String,
		ByVal lpKeyName As String,
		ByVal nDefault As Integer,
		ByVal lpFileName As String) As Integer

	''' <summary>
	''' The Integer parameters let a 0 go through as a NULL pointer. With section, key and value all
	''' NULL, the call writes nothing and only makes the system flush its cached copy of the file.
	''' </summary>
	Private Declare Ansi Function FlushPrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" (
		ByVal lpApplicationName As Integer,
		ByVal lpKeyName As Integer,
		ByVal lpString As Integer,
		ByVal lpFileName As String) As Integer

#End Region

	' Constructor. Just takes the Filename as parameter and stores it, relative to the
	' application's directory, in the class variable.
	Public Sub New(ByVal Filename As String)
		' Relative names are resolved against the application directory, not the current
		' directory. If Filename is already rooted, Path.Combine returns it unchanged.
		strFilename = Path.Combine(My.Application.Info.DirectoryPath, Filename)
	End Sub

	' Property that allows access to the Filename of the INI file.
	Public ReadOnly Property FileName() As String
		Get
			Return strFilename
		End Get
	End Property

	' Returns the string value named Key in the [Section] section of the INI file.
	' If Key was not found or contained NO value, then Default will be returned.
	'Hint: In INI files, all entries within a [Section] must have DIFFERENT names.
	Public Function GetString(ByVal Section As String, ByVal Key As String, ByVal [Default] As String) As String

		' Declare a Local variable to hold the return value.
		Dim ReturnedString As StringBuilder
		' The 256-character buffer holds at most 255 characters plus the terminator, so longer
		' stored values come back cut short.
		Dim intCharCount As Int32

		' Re-dimension the output buffer to BufferSize.
		ReturnedString = New StringBuilder(BufferSize)

		' OK, call the API
		intCharCount = GetPrivateProfileString(Section, Key, [Default], ReturnedString, ReturnedString.Capacity, strFilename)

		' Interpret the return value.
		If intCharCount > 0 Then

			' return value > 0 => successful call
			' The return value is the number of characters that were written to the
			' output buffer, not including the terminating null character. Trim the
			' buffer to the appropriate length before returning it to the caller.
			Return Left(ReturnedString.ToString(), intCharCount)
		Else

			' return value = 0 => call failed. Just return the passed default.
			Return ReturnedString.ToString
		End If

	End Function

	' Returns a 32-bit signed integer value named Key in the [Section] section of the
	' INI file. If Key was not found or contained NO valid number, then Default will be returned.
	'I have chosen 32-bit signed Integers, as these are the same as VB's 
	' Integer type and VB's Long type. A 16-bit signed integer (like VB6's Integer
	' data type would limit the value to a range from -32,768 ... 32,767.
	' A 32-bit signed integer extends the value range to -2,147,483,648 ... 2,147,483,647
	Public Function GetInteger(ByVal Section As String, ByVal Key As String, ByVal [Default] As Integer) As Integer

		' OK, call the API
		Return GetPrivateProfileInt(Section, Key, [Default], strFilename)

	End Function

	' Returns the Boolean Value (True or False) named Key in the [Section] section of 
	' the INI file. If Key was not found or contained NO valid number or any other vlaue, 
	' then Default will be returned. Any value other than 0 is True, 0 is False.
	Public Function GetBoolean(ByVal Section As String, ByVal Key As String, ByVal [Default] As Boolean) As Boolean

		' OK, call the API. We'll use the same trick here that Microsoft does in the
		' VB SendKeys command. There, in SendKeys, TRUE = -1, and FALSE = 0. Though not 
		' mentioned in the VB documentation, WE can use this knowledge when CONVERTING the 
		' default and the result value.
		' a) Convert boolean to integer  - If the parameter [Default] =  False, a value 
		'    of 0 is passed to the API call. If 'Default  = TRUE, a value of -1 is passed.
		' b) Convert 32 bit integer to boolean - If any value other than 0 is returned,
		'    then we return TRUE.
		Dim i As Integer
		' VB converts True to -1 and False to 0. WriteValue(Boolean) therefore stores "-1" or "0",
		' and both read back correctly here.
		i = GetPrivateProfileInt(Section, Key, CType([Default], Integer), strFilename)
		' Any nonzero number counts as True, so "1", "-1" and "5" all give True.
		Return (i <> 0)
	End Function

	' Writes a string value named Key in the [Section] section of the INI file.
	Public Overloads Sub WriteValue(ByVal Section As String, ByVal Key As String, ByVal Value As String)

		' OK, write the value to the INI file.
		WritePrivateProfileString(Section, Key, Value, strFilename)

	End Sub

	' Writes a 32-bit signed integer value named Key in the [Section] section of the INI file.
	Public Overloads Sub WriteValue(ByVal Section As String, ByVal Key As String, ByVal Value As Integer)

		' OK, transform the numeric value into a string and write it to the INI file.
		WriteValue(Section, Key, CStr(Value))

	End Sub

	' Writes a Boolean value named Key in the [Section] section of the INI file.
	Public Overloads Sub WriteValue(ByVal Section As String, ByVal Key As String, ByVal Value As Boolean)

		' OK, convert the Boolean into an integer and pass it 
		' to the call above for writing
		' See the explanations above why I can use this code.
		WriteValue(Section, Key, CStr(CType(Value, Integer)))
	End Sub

	' Removes the named Value from the [Section] section of the INI file.
	Public Sub DeleteValue(ByVal Section As String, ByVal Key As String)

		' In the API, a removal of a Key from INI file is indicated by the
		' lpString parameter filled with NULL. This can only be done for strings.
		' If the API is used to delete a string, then lpstring is declared As String
		' and can be set to Nothing to achieve a NULL.

		' OK, call the API function.
		WritePrivateProfileString(Section, Key, DeleteEntry, strFilename)

	End Sub

	' Removes an entire section from the INI file.
	Public Sub DeleteSection(ByVal Section As String)

		' In the API, a removal of a section from the INI file is indicated by the
		' lpKeyName and lpString parameter filled with NULL. This can only be done 
		' for strings. If the API is used to delete a string, then lpKeyName
		' and lpString are declared As String and can be set to Nothing to achieve a NULL.

		' OK, call the API.
		WritePrivateProfileString(Section, DeleteEntry, DeleteSectionValue, strFilename)

	End Sub


	''' <summary>
	''' Call this after a series of writes when the file on disk must be up to date, for example
	''' before another program reads it.
	''' </summary>
	Public Sub Flush()

		' Because WritePrivateProfileString() removes any comments etc. only when the
		' INI File is FLUSHED, I force flushing by calling the unbuffered version
		' of WritePrivateProfileString() with both lpApplicationName and lpKeyName = NULL

		FlushPrivateProfileString(0, 0, 0, strFilename)

	End Sub

	''' <summary>
	''' Returns every section name in file order. The list is limited to what fits in the
	''' 1024-character buffer.
	''' </summary>
	Public ReadOnly Property SectionsNames() As String()
		Get
			' I will return the output in an array of string, to save the caller any 
			' additional effort. Therefore, I will have to parse the actual return value
			' to the array. Thus, I cannot use the StringBuilder here, I will have
			' to allocate a string buffer from the conmmon language runtime's (CLR) memory
			' using Marshal. To do it save, I have to pre-initialize the string with
			' some dummy value of fixed length. A size of 1024 characters should be ok.
			' Allocate a buffer. Assign a default value so VB does not set the length to 0.
			Dim SectionStringLength As Integer
			Dim str,strSectionArray() As String
			' The 1024 here and the size passed to the API must stay equal, or the API could write
			' past the allocation. The buffer is freed right after its contents are copied into a
			' managed string.
			Dim SectionBuffer As IntPtr = Marshal.StringToHGlobalAuto(New String(Char.Parse(vbNullChar), 1024))

			' Call the API.
			SectionStringLength = WinAPI.GetPrivateProfileSectionNames(SectionBuffer, 1024, strFilename)

			' Copy the returned names out of the buffer.
			str = Marshal.PtrToStringAuto(SectionBuffer, SectionStringLength)
			' OK, free the allocated buffer.
			Marshal.FreeHGlobal(SectionBuffer)
			' The names are separated by null characters, with an extra Zero-Length-String after the last one.
			strSectionArray = Microsoft.VisualBasic.Split(str, vbNullChar)
			' Remove that null string.
			Array.Resize(strSectionArray, strSectionArray.Length - 1)

			' Example: for the buffer "Main\0Skin\0\0" the API returns 10, Split gives "Main",
			' "Skin", "" and the resize drops the last element. A file with no sections returns 0,
			' Split gives one "", and the result is an empty array.
			Return strSectionArray

		End Get
	End Property
#Region "Shared Version of the Functions"

	' Declare shared versions of the above API calls. All they do is to take a path + 
	' filename and call the API with its full path.

	' Returns the string value named Key in the [Section] section of the INI file.
	' If Key was not found or contained NO value, then Default will be returned.
	'Hint: In INI files, all entries whithin a [Section] must have DIFFERENT names.
	Public Shared Function GetString(
		ByVal IniFileName As String,
		ByVal Section As String,
		ByVal Key As String,
		ByVal [Default] As String) As String

		' Unlike the instance method, Path.GetFullPath resolves a relative name against the
		' current directory, not the application directory. The same text can therefore point to a
		' different file here.
		Dim ReturnedString As StringBuilder
		Dim intCharCount As Integer

		' Re-dimension the output buffer to 256 characters.
		ReturnedString = New StringBuilder(BufferSize)

		' Now, call the API with the full path of the file
		intCharCount = GetPrivateProfileString(Section, Key, [Default], ReturnedString, ReturnedString.Capacity, Path.GetFullPath(IniFileName))

		' Interpret the return value.
		If intCharCount > 0 Then
			' return value > 0 => successful call
			' The return value is the number of characters that were written to the
			' output buffer, not including the terminating null character. Trim the
			' buffer to the appropriate length before returning it to the caller.
			Return Left(ReturnedString.ToString(), intCharCount)
		Else
			' return value = 0 => call failed. Just return the passed default.
			Return ReturnedString.ToString
		End If
	End Function

	' Returns a 32-bit signed integer value named Key in the [Section] section of the
	' INI file. If Key was not found or contained NO valid number, then Default will be returned.
	' See the non-shared function above for an explanation about 16/32-bit signed integers.
	Public Shared Function GetInteger(ByVal IniFileName As String, ByVal Section As String, ByVal Key As String, ByVal [Default] As Integer) As Integer

		' The path is resolved the same way as in the shared GetString, against the current
		' directory.

		' OK, call the API with the full path of the file
		Return GetPrivateProfileInt(Section, Key, [Default], Path.GetFullPath(IniFileName))
	End Function

#End Region

End Class
