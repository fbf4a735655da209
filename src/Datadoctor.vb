' Migrates stored nationality codes in the crbank_tran table of a chosen database and then runs
' two SQL scripts kept as resources. On load, the form connects to the server named in the machine
' settings. It enables the Execute button only if that connection succeeds, and it fills the
' old-to-new code map. Execute adds the country_id column when needed and rewrites codes in two
' passes through the map. It then runs the resource scripts and resets Scth_bank_id. Each step
' reports its outcome in a message box.
Imports eZeeCommonLib
Imports eZeeNextGen.Core

Public Class Datadoctor

    ''' <summary>
    ''' Maps a stored nationality code (key) to its replacement code (value). Filled once in
    ''' Datadoctor_Load and read only by btnExecute_Click.
    ''' </summary>
    Dim dicSCTH_Nationality As New Dictionary(Of String, String)
#Region "Connection"

    ''' <summary>
    ''' Returns True only when both connections open; on an exception it shows the message and falls
    ''' off the end, so the Function returns False, which keeps the Execute button disabled.
    ''' </summary>
    Public Function connection() As Boolean
        Try
            Dim xDatabase As eZeeDatabase = New eZeeDatabase()
            ' The server name comes from the machine settings stored for the DATADOCTOR
            ' application, and both connections below use it.
            Dim xMachineSettings As New clsMachineSettings(enApplication.DATADOCTOR)
            xDatabase.ServerName = xMachineSettings._ServerName
            xDatabase.Connect()
            eZeeDatabase.change_database(My.Settings.ConnectionDataDoctor) ' this database change for other database connection

            ' A second connection object targets the same server and the database named by
            ' My.Settings.ConnectionDataDoctor, so both connections point at one database.
            Dim objErpConn As New eZee.Data.Manager.SQLConnection
            objErpConn.ServerName = xMachineSettings._ServerName
            objErpConn.DatabaseName = My.Settings.ConnectionDataDoctor
            objErpConn.Connect()

            Return True
        Catch ex As Exception
            MsgBox(ex.Message())
        End Try

    End Function


#End Region

    ''' <summary>
    ''' Builds the old-to-new code map used by btnExecute_Click, whose loops call CInt on each
    ''' value, so every value must be numeric text.
    ''' </summary>
    Private Sub LoadNationality()
        ' A repeated old code keeps its first pair: its later Add throws and is skipped.
        On Error Resume Next
        ' Clearing first means a repeated call rebuilds the same map instead of stacking pairs on
        ' top of earlier ones.
        dicSCTH_Nationality.Clear()
        dicSCTH_Nationality.Add("0054", "0213")
        dicSCTH_Nationality.Add("0130", "0290")
        dicSCTH_Nationality.Add("0247", "0406")
        dicSCTH_Nationality.Add("0405", "0284")
        dicSCTH_Nationality.Add("0021", "0180")
        dicSCTH_Nationality.Add("0375", "0015")
        dicSCTH_Nationality.Add("0386", "0134")
        dicSCTH_Nationality.Add("0277", "0137")
        dicSCTH_Nationality.Add("0019", "0170")
        dicSCTH_Nationality.Add("0332", "0209")
        dicSCTH_Nationality.Add("0179", "0101")
        dicSCTH_Nationality.Add("0060", "0074")
        dicSCTH_Nationality.Add("0218", "0236")
        dicSCTH_Nationality.Add("0075", "0337")
        dicSCTH_Nationality.Add("0112", "0139")
        dicSCTH_Nationality.Add("0118", "0261")
        dicSCTH_Nationality.Add("0243", "0187")
        dicSCTH_Nationality.Add("0087", "0119")
        dicSCTH_Nationality.Add("0245", "0344")
        dicSCTH_Nationality.Add("0334", "0194")
        dicSCTH_Nationality.Add("0131", "0346")
        dicSCTH_Nationality.Add("0189", "0181")
        dicSCTH_Nationality.Add("0255", "0250")
        dicSCTH_Nationality.Add("0113", "0154")
        dicSCTH_Nationality.Add("0408", "0148")
        dicSCTH_Nationality.Add("0412", "0492")
        dicSCTH_Nationality.Add("0079", "0254")
        dicSCTH_Nationality.Add("0081", "0373")
        dicSCTH_Nationality.Add("0338", "0245")
        dicSCTH_Nationality.Add("0219", "0230")
        dicSCTH_Nationality.Add("0358", "0207")
        dicSCTH_Nationality.Add("0088", "0034")
        dicSCTH_Nationality.Add("0191", "0297")
        dicSCTH_Nationality.Add("0323", "0122")
        dicSCTH_Nationality.Add("0111", "0202")
        dicSCTH_Nationality.Add("0293", "0235")
        dicSCTH_Nationality.Add("0188", "0262")
        dicSCTH_Nationality.Add("0080", "0173")
        dicSCTH_Nationality.Add("0257", "0099")
        dicSCTH_Nationality.Add("0046", "0366")
        dicSCTH_Nationality.Add("0105", "0305")
        dicSCTH_Nationality.Add("0276", "0028")
        dicSCTH_Nationality.Add("0061", "0094")
        dicSCTH_Nationality.Add("0039", "0141")
        dicSCTH_Nationality.Add("0040", "0177")
        dicSCTH_Nationality.Add("0207", "0031")
        dicSCTH_Nationality.Add("0264", "0138")
        dicSCTH_Nationality.Add("0235", "0410")
        dicSCTH_Nationality.Add("0044", "0206")
        dicSCTH_Nationality.Add("0048", "0033")
        dicSCTH_Nationality.Add("0287", "0324")
        dicSCTH_Nationality.Add("0062", "0294")
        dicSCTH_Nationality.Add("0077", "0161")
        dicSCTH_Nationality.Add("0333", "0065")
        dicSCTH_Nationality.Add("0008", "0426")
        dicSCTH_Nationality.Add("0089", "0309")
        dicSCTH_Nationality.Add("0102", "0007")
        dicSCTH_Nationality.Add("0194", "0418")
        dicSCTH_Nationality.Add("0259", "0003")
        dicSCTH_Nationality.Add("0268", "0112")
        dicSCTH_Nationality.Add("0032", "0125")
        dicSCTH_Nationality.Add("0050", "0374")
        dicSCTH_Nationality.Add("0005", "0256")
        dicSCTH_Nationality.Add("0281", "0075")
        dicSCTH_Nationality.Add("0164", "0025")
        dicSCTH_Nationality.Add("0017", "0199")
        dicSCTH_Nationality.Add("0400", "0070")
        dicSCTH_Nationality.Add("0126", "0226")
        dicSCTH_Nationality.Add("0318", "0417")
        dicSCTH_Nationality.Add("0363", "0441")
        dicSCTH_Nationality.Add("0059", "0200")
        dicSCTH_Nationality.Add("0323", "0138")
        dicSCTH_Nationality.Add("0120", "0042")
        dicSCTH_Nationality.Add("0357", "0280")
        dicSCTH_Nationality.Add("0289", "0175")
        dicSCTH_Nationality.Add("0312", "0435")
        dicSCTH_Nationality.Add("0093", "0168")
        dicSCTH_Nationality.Add("0117", "0232")
        dicSCTH_Nationality.Add("0362", "0430")
        dicSCTH_Nationality.Add("0336", "0267")
        dicSCTH_Nationality.Add("0149", "0083")
        dicSCTH_Nationality.Add("0170", "0352")
        dicSCTH_Nationality.Add("0318", "0420")
        dicSCTH_Nationality.Add("0266", "0406")
        dicSCTH_Nationality.Add("0265", "0481")
        dicSCTH_Nationality.Add("0250", "0143")
        dicSCTH_Nationality.Add("0235", "0159")
        dicSCTH_Nationality.Add("0182", "0238")
        dicSCTH_Nationality.Add("0381", "0217")
        dicSCTH_Nationality.Add("0206", "0246")
        dicSCTH_Nationality.Add("0350", "0247")
        dicSCTH_Nationality.Add("0327", "0254")
        dicSCTH_Nationality.Add("0398", "0104")
        dicSCTH_Nationality.Add("0385", "0229")
        dicSCTH_Nationality.Add("0369", "0158")
        dicSCTH_Nationality.Add("0275", "0034")
        dicSCTH_Nationality.Add("0409", "0488")
        dicSCTH_Nationality.Add("0204", "0245")
        dicSCTH_Nationality.Add("0305", "0122")
        dicSCTH_Nationality.Add("0415", "0239")
        dicSCTH_Nationality.Add("0196", "0211")
        dicSCTH_Nationality.Add("0137", "0230")
        ' The key "0021" is also added at three later points, but only its first pair, mapping to
        ' "0180", stays in the map.
        dicSCTH_Nationality.Add("0021", "0160")
        dicSCTH_Nationality.Add("0126", "0090")
        dicSCTH_Nationality.Add("0233", "0048")
        dicSCTH_Nationality.Add("0327", "0320")
        dicSCTH_Nationality.Add("0037", "0320")
        dicSCTH_Nationality.Add("0099", "0049")
        dicSCTH_Nationality.Add("0003", "0112")
        dicSCTH_Nationality.Add("0042", "0108")
        dicSCTH_Nationality.Add("0408", "0231")
        dicSCTH_Nationality.Add("0131", "0017")
        dicSCTH_Nationality.Add("0217", "0072")
        dicSCTH_Nationality.Add("0238", "0217")
        dicSCTH_Nationality.Add("0316", "0010")
        dicSCTH_Nationality.Add("0250", "0171")
        dicSCTH_Nationality.Add("0048", "0218")
        dicSCTH_Nationality.Add("0236", "0366")
        dicSCTH_Nationality.Add("0178", "0251")
        dicSCTH_Nationality.Add("0262", "0354")
        dicSCTH_Nationality.Add("0309", "0197")
        ' CInt("069") gives 69, so this pair writes -69 and then 69, the same as a four-digit
        ' "0069" would.
        dicSCTH_Nationality.Add("0328", "069")
        dicSCTH_Nationality.Add("0042", "0094")
        dicSCTH_Nationality.Add("0064", "0144")
        dicSCTH_Nationality.Add("0275", "0113")
        dicSCTH_Nationality.Add("0129", "0142")
        dicSCTH_Nationality.Add("0133", "0172")
        dicSCTH_Nationality.Add("0036", "0217")
        dicSCTH_Nationality.Add("0172", "0091")
        dicSCTH_Nationality.Add("0326", "0047")
        dicSCTH_Nationality.Add("0123", "0006")
        dicSCTH_Nationality.Add("0232", "0008")
        dicSCTH_Nationality.Add("0316", "0036")
        dicSCTH_Nationality.Add("0293", "0014")
        dicSCTH_Nationality.Add("0321", "0365")
        dicSCTH_Nationality.Add("0097", "0140")
        dicSCTH_Nationality.Add("0024", "0106")
        dicSCTH_Nationality.Add("0159", "0109")
        dicSCTH_Nationality.Add("0166", "0005")
        dicSCTH_Nationality.Add("0041", "0197")
        dicSCTH_Nationality.Add("0051", "0182")
        dicSCTH_Nationality.Add("0292", "0188")
        dicSCTH_Nationality.Add("0300", "0179")
        dicSCTH_Nationality.Add("0275", "0327")
        dicSCTH_Nationality.Add("0255", "0384")
        dicSCTH_Nationality.Add("0380", "0466")
        dicSCTH_Nationality.Add("0169", "0215")
        dicSCTH_Nationality.Add("0058", "0213")
        dicSCTH_Nationality.Add("0069", "0173")
        dicSCTH_Nationality.Add("0400", "0225")
        dicSCTH_Nationality.Add("0024", "0134")
        dicSCTH_Nationality.Add("0090", "0210")
        dicSCTH_Nationality.Add("0242", "0179")
        dicSCTH_Nationality.Add("0007", "0030")
        dicSCTH_Nationality.Add("0102", "0251")
        dicSCTH_Nationality.Add("0231", "0469")
        dicSCTH_Nationality.Add("0032", "0469")
        dicSCTH_Nationality.Add("0186", "0241")
        dicSCTH_Nationality.Add("0044", "0006")
        dicSCTH_Nationality.Add("0074", "0091")
        dicSCTH_Nationality.Add("0259", "0350")
        dicSCTH_Nationality.Add("0384", "0153")
        dicSCTH_Nationality.Add("0064", "0252")
        dicSCTH_Nationality.Add("0355", "0016")
        dicSCTH_Nationality.Add("0092", "0438")
        dicSCTH_Nationality.Add("0347", "0188")
        dicSCTH_Nationality.Add("0268", "0233")
        dicSCTH_Nationality.Add("0257", "0363")
        dicSCTH_Nationality.Add("0411", "0448")
        dicSCTH_Nationality.Add("0097", "0178")
        dicSCTH_Nationality.Add("0060", "0453")
        dicSCTH_Nationality.Add("0244", "0201")
        dicSCTH_Nationality.Add("0202", "0094")
        dicSCTH_Nationality.Add("0379", "0238")
        dicSCTH_Nationality.Add("0206", "0232")
        dicSCTH_Nationality.Add("0302", "0010")
        dicSCTH_Nationality.Add("0174", "0195")
        dicSCTH_Nationality.Add("0008", "0194")
        dicSCTH_Nationality.Add("0064", "0291")
        dicSCTH_Nationality.Add("0234", "0033")
        dicSCTH_Nationality.Add("0153", "0011")
        dicSCTH_Nationality.Add("0228", "0135")
        dicSCTH_Nationality.Add("0052", "0249")
        dicSCTH_Nationality.Add("0183", "0262")
        dicSCTH_Nationality.Add("0380", "0177")
        dicSCTH_Nationality.Add("0160", "0316")
        dicSCTH_Nationality.Add("0208", "0420")
        dicSCTH_Nationality.Add("0446", "0164")
        dicSCTH_Nationality.Add("0208", "0162")
        dicSCTH_Nationality.Add("0029", "0020")
        dicSCTH_Nationality.Add("0269", "0293")
        dicSCTH_Nationality.Add("0418", "0223")
        dicSCTH_Nationality.Add("0191", "0184")
        dicSCTH_Nationality.Add("0287", "0130")
        dicSCTH_Nationality.Add("0242", "0468")
        dicSCTH_Nationality.Add("0164", "0376")
        dicSCTH_Nationality.Add("0386", "0051")
        dicSCTH_Nationality.Add("0141", "0040")
        dicSCTH_Nationality.Add("0021", "0474")
        dicSCTH_Nationality.Add("0315", "0432")
        dicSCTH_Nationality.Add("0421", "0221")
        dicSCTH_Nationality.Add("0385", "0160")
        dicSCTH_Nationality.Add("0122", "0075")
        dicSCTH_Nationality.Add("0024", "0175")
        dicSCTH_Nationality.Add("0380", "0220")
        dicSCTH_Nationality.Add("0034", "0030")
        dicSCTH_Nationality.Add("0434", "0051")
        dicSCTH_Nationality.Add("0118", "0167")
        dicSCTH_Nationality.Add("0229", "0086")
        dicSCTH_Nationality.Add("0187", "0014")
        dicSCTH_Nationality.Add("0393", "0045")
        dicSCTH_Nationality.Add("0366", "0232")
        dicSCTH_Nationality.Add("0107", "0006")
        dicSCTH_Nationality.Add("0291", "0391")
        dicSCTH_Nationality.Add("0115", "0127")
        dicSCTH_Nationality.Add("0146", "0295")
        dicSCTH_Nationality.Add("0257", "0341")
        dicSCTH_Nationality.Add("0146", "0291")
        dicSCTH_Nationality.Add("0114", "0316")
        dicSCTH_Nationality.Add("0259", "0298")
        dicSCTH_Nationality.Add("0071", "0091")
        dicSCTH_Nationality.Add("0012", "0364")
        dicSCTH_Nationality.Add("0195", "0307")
        dicSCTH_Nationality.Add("0165", "0262")
        dicSCTH_Nationality.Add("0364", "0118")
        dicSCTH_Nationality.Add("0316", "0394")
        dicSCTH_Nationality.Add("0340", "0258")
        dicSCTH_Nationality.Add("0126", "0277")
        dicSCTH_Nationality.Add("0151", "0121")
        dicSCTH_Nationality.Add("0020", "0407")
        dicSCTH_Nationality.Add("0384", "0403")
        dicSCTH_Nationality.Add("0013", "0017")
        dicSCTH_Nationality.Add("0292", "0105")
        dicSCTH_Nationality.Add("0171", "0307")
        dicSCTH_Nationality.Add("0304", "0084")
        dicSCTH_Nationality.Add("0075", "0369")
        dicSCTH_Nationality.Add("0187", "0027")
        dicSCTH_Nationality.Add("0204", "0120")
        dicSCTH_Nationality.Add("0058", "0211")
        dicSCTH_Nationality.Add("0158", "0139")
        dicSCTH_Nationality.Add("0108", "0011")
        dicSCTH_Nationality.Add("0020", "0058")
        dicSCTH_Nationality.Add("0224", "0225")
        dicSCTH_Nationality.Add("0148", "0049")
        dicSCTH_Nationality.Add("0044", "0254")
        dicSCTH_Nationality.Add("0095", "0254")
        dicSCTH_Nationality.Add("0349", "0217")
        dicSCTH_Nationality.Add("0209", "0127")
        dicSCTH_Nationality.Add("0304", "0153")
        dicSCTH_Nationality.Add("0308", "0345")
        dicSCTH_Nationality.Add("0301", "0004")
        dicSCTH_Nationality.Add("0326", "0155")
        dicSCTH_Nationality.Add("0255", "0065")
        dicSCTH_Nationality.Add("0324", "0207")
        dicSCTH_Nationality.Add("0184", "0203")
        dicSCTH_Nationality.Add("0295", "0306")
        dicSCTH_Nationality.Add("0268", "0146")
        dicSCTH_Nationality.Add("0109", "0247")
        dicSCTH_Nationality.Add("0112", "0350")
        dicSCTH_Nationality.Add("0179", "0212")
        dicSCTH_Nationality.Add("0186", "0216")
        dicSCTH_Nationality.Add("0121", "0248")
        dicSCTH_Nationality.Add("0374", "0425")
        dicSCTH_Nationality.Add("0096", "0412")
        dicSCTH_Nationality.Add("0229", "0007")
        dicSCTH_Nationality.Add("0174", "0115")
        dicSCTH_Nationality.Add("0257", "0451")
        dicSCTH_Nationality.Add("0060", "0262")
        dicSCTH_Nationality.Add("0316", "0220")
        dicSCTH_Nationality.Add("0385", "0246")
        dicSCTH_Nationality.Add("0354", "0287")
        dicSCTH_Nationality.Add("0382", "0365")
        dicSCTH_Nationality.Add("0454", "0215")
        dicSCTH_Nationality.Add("0064", "0194")
        dicSCTH_Nationality.Add("0043", "0196")
        dicSCTH_Nationality.Add("0294", "0074")
        dicSCTH_Nationality.Add("0346", "0013")
        dicSCTH_Nationality.Add("0033", "0119")
        dicSCTH_Nationality.Add("0328", "0023")
        dicSCTH_Nationality.Add("0120", "0493")
        dicSCTH_Nationality.Add("0351", "0482")
        dicSCTH_Nationality.Add("0158", "0240")
        dicSCTH_Nationality.Add("0264", "0015")
        dicSCTH_Nationality.Add("0242", "0137")
        dicSCTH_Nationality.Add("0030", "0257")
        dicSCTH_Nationality.Add("0133", "0421")
        dicSCTH_Nationality.Add("0401", "0100")
        dicSCTH_Nationality.Add("0229", "0019")
        dicSCTH_Nationality.Add("0305", "0469")
        dicSCTH_Nationality.Add("0412", "0331")
        dicSCTH_Nationality.Add("0122", "0283")
        dicSCTH_Nationality.Add("0262", "0387")
        dicSCTH_Nationality.Add("0440", "0224")
        dicSCTH_Nationality.Add("0317", "0307")
        dicSCTH_Nationality.Add("0176", "0185")
        dicSCTH_Nationality.Add("0298", "0430")
        dicSCTH_Nationality.Add("0256", "0410")
        dicSCTH_Nationality.Add("0224", "0262")
        dicSCTH_Nationality.Add("0222", "0029")
        dicSCTH_Nationality.Add("0021", "0233")
        dicSCTH_Nationality.Add("0011", "0302")
        dicSCTH_Nationality.Add("0139", "0104")
        dicSCTH_Nationality.Add("0159", "0374")
        dicSCTH_Nationality.Add("0032", "0280")
        dicSCTH_Nationality.Add("0131", "0489")
        dicSCTH_Nationality.Add("0203", "0071")
        dicSCTH_Nationality.Add("0088", "0131")
        dicSCTH_Nationality.Add("0032", "0297")
        dicSCTH_Nationality.Add("0338", "0410")
        dicSCTH_Nationality.Add("0107", "0480")
        dicSCTH_Nationality.Add("0324", "0377")
        dicSCTH_Nationality.Add("0136", "0458")
        dicSCTH_Nationality.Add("0142", "0027")
        dicSCTH_Nationality.Add("0344", "0268")
        dicSCTH_Nationality.Add("0263", "0261")
        dicSCTH_Nationality.Add("0185", "0438")
    End Sub

#Region "Execute"

    ''' <summary>
    ''' Runs every migration step in a fixed order inside one Try. The first failing step shows its
    ''' message, and the steps after it are skipped.
    ''' </summary>
    Private Sub btnExecute_Click(sender As System.Object, e As System.EventArgs) Handles btnExecute.Click

        Dim strQ As String = String.Empty
        Dim objDataOperation As New clsDataOperation

        Try

            ' COL_LENGTH returns NULL when the column is missing, so the column is added only
            ' once, and running the button again does not fail on an existing column.
            strQ = "IF COL_LENGTH('dbo.crbank_tran','country_id') IS NULL ALTER TABLE [dbo].[crbank_tran] ADD [country_id] [INT] NULL "
            objDataOperation.ExecNonQuery(strQ)

            ' The column is INT, so SQL Server converts the NVarChar parameters to numbers before
            ' comparing. For example, the pair "0054" -> "0213" first marks rows holding 54 as -213,
            ' and the second pass below turns -213 into 213, so a new code that is also a later
            ' pair's old code is not converted twice.
            ' If the column was only just added, every row is NULL and no row matches.
            For Each pair In dicSCTH_Nationality

                ' The same parameter names are reused on each pass, so the parameters from the
                ' previous pair must be cleared before they are added again.
                objDataOperation.ClearParameters()
                strQ = "Update crbank_tran set country_id = @GiataCodeFrom where country_id = @SCTHCode"
                objDataOperation.AddParameter("@SCTHCode", SqlDbType.NVarChar, eZeeDataType.COUNTRY_SIZE, pair.Key)
                ' The new code is written negated as a temporary marker, so a row that already
                ' holds a new code is never matched by a later pair whose old code equals it. Any
                ' row that already held a negative value equal to a marker would also be changed
                ' in the second pass.
                objDataOperation.AddParameter("@GiataCodeFrom", SqlDbType.NVarChar, eZeeDataType.COUNTRY_SIZE, -CInt(pair.Value))
                objDataOperation.ExecNonQuery(strQ)
            Next
            ' The second pass relies on strQ still holding the UPDATE text set in the first loop,
            ' so a new statement assigned between the two loops would break it.
            For Each pair In dicSCTH_Nationality
                objDataOperation.ClearParameters()
                ' Each marker -n is turned back into n. When two pairs share a new code, such as
                ' "0406", the second run for that code finds no marked rows and changes nothing.
                objDataOperation.AddParameter("@SCTHCode", SqlDbType.NVarChar, eZeeDataType.COUNTRY_SIZE, -CInt(pair.Value))
                ' The positive value is passed as the original text, so SQL Server stores the
                ' numeric form of the code, for example 213 for "0213".
                objDataOperation.AddParameter("@GiataCodeFrom", SqlDbType.NVarChar, eZeeDataType.COUNTRY_SIZE, pair.Value)
                objDataOperation.ExecNonQuery(strQ)
            Next

            ' The first resource script runs on the connection's current database.
            strQ = My.Resources.FD_10166__Peldarel_
            objDataOperation.ExecNonQuery(strQ)

            strQ = My.Resources.FD_10166__Peldarel___insertbookingtransaction_
            ' The second resource script is prefixed with a USE statement, so it runs against the
            ' database named by db_name_WH instead of the current one.
            objDataOperation.ExecNonQuery("use " & db_name_WH & " " & strQ & " ")

            ' A non-empty ErrorMessage is raised as an exception, so the Catch shows it and skips
            ' the success message and the Scth_bank_id update below.
            If objDataOperation.ErrorMessage <> "" Then
                Throw New Exception(objDataOperation.ErrorMessage)
            End If

            MsgBox("Hotel Script executed successfully", MsgBoxStyle.Information)

            ' The update runs only when the Scth_bank_id column exists, and it zeroes the column
            ' in each row where it equals that same row's mybankid column.
            strQ = "IF COL_LENGTH('dbo.crbank_tran','Scth_bank_id') IS NOT NULL Update crbank_tran set Scth_bank_id = 0 where Scth_bank_id = mybankid"
            objDataOperation.ExecNonQuery(strQ)
            ' This check turns a recorded error into an exception, in the same way as the check
            ' after the resource scripts.
            If objDataOperation.ErrorMessage <> "" Then
                Throw New Exception(objDataOperation.ErrorMessage)
            End If

            MsgBox("Extra ForignX Script executed successfully", MsgBoxStyle.Information)

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' The reference is dropped whether the steps succeed or fail, and a new
            ' clsDataOperation is created on the next click.
            objDataOperation = Nothing
        End Try


    End Sub

#End Region

    ''' <summary>
    ''' The connection must be opened before the button state is set. The map is filled even when
    ''' the connection fails, but then the button stays disabled, so the map is never used.
    ''' </summary>
    Private Sub Datadoctor_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        btnExecute.Enabled = Me.connection()
        Call LoadNationality()
    End Sub

    ''' <summary>
    ''' Closes the form. No clean-up is needed, because btnExecute_Click keeps no data operation
    ''' alive after it returns.
    ''' </summary>
    Private Sub btnExit_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)

    End Sub
End Class
