' Program entry point that runs only when this machine's IP matches the Start_PC_IP setting: it
' initialises data access, loads the group, company and business unit, logs in, then shows the
' start form modally.
Option Strict Off
Option Explicit On

Imports DataControl
Imports ERP
Imports System.Windows.Forms

Module Module1
    Sub Main()

        If Op.MyIP.ToString = My.Settings.Start_PC_IP Then

            DC.Ini(True)

            SHBGroup = New Group
            SHBGroup.Load_V2()
            SHB = SHBGroup.Companys(1)
            theBu = SHB.GetBu(1)

            Application.EnableVisualStyles()

            Company.Login(45, 29, 249, "<password>")

            Dim fmGYS As Form = Start_Form(My.Application.CommandLineArgs)

            fmGYS.ShowDialog()

        End If

    End Sub

End Module
