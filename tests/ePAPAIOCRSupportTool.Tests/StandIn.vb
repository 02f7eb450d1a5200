Imports System.Data.SqlClient

''' <summary>
''' What tests/run.sh set up: the folder the install stand-in wrote into, and SQL on the SQL Server stand-in.
''' </summary>
Friend Module StandIn

    ''' <summary>The install stand-in's root folder.</summary>
    Public ReadOnly Property Root As String
        Get
            Return Environment.GetEnvironmentVariable("EPAP_STANDIN_ROOT")
        End Get
    End Property

    ''' <summary>Runs one statement on a DB of the SQL Server stand-in.</summary>
    Public Sub Execute(ByVal database As String, ByVal sql As String, ByVal ParamArray params() As SqlParameter)
        Dim login As String = If(database = "Pap05DB", "user id=epap;password=EpapPass01!", "user id=epapcloud;password=CloudPass01!")
        Using con As New SqlConnection("Server=127.0.0.1,14330;Database=" & database & ";" & login)
            con.Open()
            Using cmd As New SqlCommand(sql, con)
                cmd.Parameters.AddRange(params)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Shows the data-storage screen as Main does after a login and runs the script on it.</summary>
    Public Function ShowDataStorage(ByVal isCloud As Boolean, ByVal driver As UiDriver) As DialogResult
        ScanSnapCommonUtil.strcCloudInfo.isCloud = isCloud
        Dim form As New frmScanSnapDataStorage With {.cloudInfo = frmePAPCloudLogin.cloudInfo}
        Return driver.Run(Function() form.ShowDialog())
    End Function

    ''' <summary>Clears the two "open folder" boxes (Mono cannot open a folder) and clicks a button.</summary>
    Public Sub Click(ByVal form As Form, ByVal button As String)
        UiDriver.Find(Of CheckBox)(form, "chkCreateFolOpen").Checked = False
        UiDriver.Find(Of CheckBox)(form, "chkScanDataFolOpen").Checked = False
        UiDriver.Find(Of Button)(form, button).PerformClick()
    End Sub

End Module
