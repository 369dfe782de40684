''' <summary>
''' The window Module1.Main opens: the form of this program named first on the command line (its
''' class name, e.g. frmLogis_Main, frmDII_Role_Exe, frmTouchIO or frmExe_Logistics), else
''' frmLogisIncomeManage, Main's own window.
''' </summary>
Module modStart

    ''' <summary>
    ''' Makes the form whose class (case-insensitive) is named by Args(0); no name gives
    ''' frmLogisIncomeManage. A name that is no form of this program made without arguments raises
    ''' an ArgumentException.
    ''' </summary>
    Public Function Start_Form(ByVal Args As IList(Of String)) As Form
        If Args Is Nothing OrElse Args.Count = 0 OrElse Args(0).Trim() = "" Then Return New frmLogisIncomeManage
        Dim Name As String = Args(0).Trim()
        Dim T As Type = GetType(modStart).Assembly.GetType("Logistics." & Name, False, True)
        If T Is Nothing OrElse Not GetType(Form).IsAssignableFrom(T) OrElse T.GetConstructor(Type.EmptyTypes) Is Nothing Then
            Throw New ArgumentException("No window of Logistics is named " & Name & ".")
        End If
        Return CType(Activator.CreateInstance(T), Form)
    End Function

End Module
