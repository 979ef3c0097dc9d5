Imports System.Reflection

Namespace BrareNex.Libraries

    ''' <summary>Tells the user which program this is.</summary>
    Public NotInheritable Class AboutBox

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Shows the title, version and description of the program that is running (the entry
        ''' assembly) in a modal message box.
        ''' </summary>
        Public Shared Sub Show()
            Dim Asm As Assembly = Assembly.GetEntryAssembly()
            ' A host that is not an exe (a test runner, say) has no entry assembly.
            If Asm Is Nothing Then Asm = Assembly.GetCallingAssembly()
            Dim Title As String = Asm.GetName.Name
            Dim TitleAttr As AssemblyTitleAttribute = CType(Attribute.GetCustomAttribute(Asm, GetType(AssemblyTitleAttribute)), AssemblyTitleAttribute)
            If TitleAttr IsNot Nothing AndAlso TitleAttr.Title <> "" Then Title = TitleAttr.Title
            Dim Desc As String = ""
            Dim DescAttr As AssemblyDescriptionAttribute = CType(Attribute.GetCustomAttribute(Asm, GetType(AssemblyDescriptionAttribute)), AssemblyDescriptionAttribute)
            If DescAttr IsNot Nothing Then Desc = DescAttr.Description
            MessageBox.Show(String.Format("{0}{1}Version {2}{1}{1}{3}", Title, vbCrLf, Asm.GetName.Version, Desc).Trim, "About " & Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

    End Class

End Namespace
