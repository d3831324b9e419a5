' Brings one MySQL table up to a fixed column layout, either by creating it or by altering it
' where it already stands. StCreate looks up the database and table pair in the shared _dataTable.
' A matching row sends it down a chain of ALTER TABLE batches, each run only when FieldExist
' returns False for that batch's marker column, and it then returns. With no matching row it
' builds a single CREATE TABLE statement holding the full layout and runs it through DB_EXECUTE.
' The ALTER batches have to stay in their present order, because later batches place columns AFTER
' columns that earlier batches add or rename.
Partial Public Class clsConnection

    ''' <summary>
    ''' myCon is passed unchanged to every DB_EXECUTE call, and DbName is passed along with it.
    ''' DbName also qualifies the first four ALTER statements. The method returns nothing; its only
    ''' effects are the statements it executes.
    ''' </summary>
    Private Sub StCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, DbName As String, tbName As String)
        Dim SelDT As DataRow()
        Dim strSQL As String = ""
        ' With no lookup table there is nothing to test the pair against, so in that case the
        ' method leaves the database untouched: nothing is created and nothing is altered.
        If _dataTable Is Nothing Then Exit Sub
        ' The two names are substituted into a DataTable filter expression and matched against two
        ' columns of _dataTable. Any returned row is taken to mean the table already exists. For
        ' example, DbName "a" and tbName "b" give a filter with 'a' and 'b' in the quoted slots,
        ' and one or more matching rows lead to the ALTER path.
        SelDT = _dataTable.Select(String.Format("데이터베이스 = '{0}' AND 테이블명 = '{1}'", DbName, tbName))
        ' An empty result falls through this empty branch to the CREATE TABLE code after End If. A
        ' non-empty result runs the migrations below and leaves before reaching that code.
        If SelDT.Length = 0 Then
        Else
            ' Each guard tests one marker column only, so its batch is treated as wholly present
            ' or wholly absent, and the batch's other columns are never checked on their own.
            ' These two columns carry no AFTER clause, so MySQL appends them at the end of the
            ' existing column list.
            If FieldExist(DbName, tbName, "st_drugmargin") = False Then
                ' This statement and the next three batches qualify the table as DbName.tbName.
                ' They therefore name their database explicitly instead of relying on the
                ' connection's current one.
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL = strSQL + " ADD st_drugmargin DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_schong DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            ' These four columns are appended at the end. st_ghansisul and st_bhanmulri must exist
            ' before the st_gjinchung batch runs, because that batch positions st_ghansisulchung,
            ' st_ghanchupyak and st_chongkumak AFTER them.
            If FieldExist(DbName, tbName, "st_ghansisul") = False Then
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL = strSQL + " ADD st_ghansisul DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_ghanmulri DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_bhansisul DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_bhanmulri DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            ' The presence of st_gtoyak2 means the four renames have already happened. CHANGE
            ' renames each old column and redeclares it as DOUBLE DEFAULT 0, so the statement
            ' expects st_gtoyak, st_btoyak, st_gjusa and st_bjusa under their old names. The
            ' st_gjinchung batch depends on the new names; for example, st_gtoyak2chung goes AFTER
            ' st_gtoyak2.
            If FieldExist(DbName, tbName, "st_gtoyak2") = False Then
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL = strSQL + " CHANGE st_gtoyak  st_gtoyak2 DOUBLE DEFAULT 0, "
                strSQL = strSQL + " CHANGE st_btoyak  st_btoyak2 DOUBLE DEFAULT 0, "
                strSQL = strSQL + " CHANGE st_gjusa  st_gjusa2 DOUBLE DEFAULT 0, "
                strSQL = strSQL + " CHANGE st_bjusa  st_bjusa2 DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            ' In this largest batch, each new column is placed with AFTER next to a related
            ' column. Many clauses point at a column added by an earlier clause of the same
            ' statement, such as st_gjinall AFTER st_gjinchung. Moving a clause above the one it
            ' refers to would make the ALTER name a column that does not exist yet, and the
            ' statement would fail.
            If FieldExist(DbName, tbName, "st_gjinchung") = False Then
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                ' Most categories follow one pattern: an existing base column st_gX gains
                ' st_gXchung right after it, and then st_gXall after that. For jin the result is
                ' st_gjin, st_gjinchung, st_gjinall, followed by whatever came after st_gjin
                ' before.
                strSQL = strSQL + " ADD st_gjinchung DOUBLE DEFAULT 0 AFTER st_gjin, "
                strSQL = strSQL + " ADD st_gjinall DOUBLE DEFAULT 0 AFTER st_gjinchung, "
                strSQL = strSQL + " ADD st_gibchung DOUBLE DEFAULT 0 AFTER st_gib, "
                strSQL = strSQL + " ADD st_giball DOUBLE DEFAULT 0 AFTER st_gibchung, "
                strSQL = strSQL + " ADD st_gdietchung DOUBLE DEFAULT 0 AFTER st_gdiet, "
                strSQL = strSQL + " ADD st_gdietall DOUBLE DEFAULT 0 AFTER st_gdietchung, "
                ' When the base column is itself new, the whole group is chained from an older
                ' column. Here st_gtoyak1 goes after st_bdiet, st_gtoyak1chung after it,
                ' st_gtoyak1all next and st_btoyak1 last. That leaves st_bdiet, st_gtoyak1,
                ' st_gtoyak1chung, st_gtoyak1all, st_btoyak1 as consecutive columns.
                strSQL = strSQL + " ADD st_gtoyak1 DOUBLE DEFAULT 0 AFTER st_bdiet, "
                strSQL = strSQL + " ADD st_gtoyak1chung DOUBLE DEFAULT 0 AFTER st_gtoyak1, "
                strSQL = strSQL + " ADD st_gtoyak1all DOUBLE DEFAULT 0 AFTER st_gtoyak1chung, "
                strSQL = strSQL + " ADD st_btoyak1 DOUBLE DEFAULT 0 AFTER st_gtoyak1all, "
                strSQL = strSQL + " ADD st_gtoyak2chung DOUBLE DEFAULT 0 AFTER st_gtoyak2, "
                strSQL = strSQL + " ADD st_gtoyak2all DOUBLE DEFAULT 0 AFTER st_gtoyak2chung, "
                ' The st_gjusa1 group hangs off st_btoyak2, a name that exists only once the
                ' rename batch has run.
                strSQL = strSQL + " ADD st_gjusa1 DOUBLE DEFAULT 0 AFTER st_btoyak2, "
                strSQL = strSQL + " ADD st_gjusa1chung DOUBLE DEFAULT 0 AFTER st_gjusa1, "
                strSQL = strSQL + " ADD st_gjusa1all DOUBLE DEFAULT 0 AFTER st_gjusa1chung, "
                strSQL = strSQL + " ADD st_bjusa1 DOUBLE DEFAULT 0 AFTER st_gjusa1all, "
                strSQL = strSQL + " ADD st_gjusa2chung DOUBLE DEFAULT 0 AFTER st_gjusa2, "
                strSQL = strSQL + " ADD st_gjusa2all DOUBLE DEFAULT 0 AFTER st_gjusa2chung, "
                strSQL = strSQL + " ADD st_gmachichung DOUBLE DEFAULT 0 AFTER st_gmachi, "
                strSQL = strSQL + " ADD st_gmachiall DOUBLE DEFAULT 0 AFTER st_gmachichung, "
                strSQL = strSQL + " ADD st_gsusulchung DOUBLE DEFAULT 0 AFTER st_gsusul, "
                strSQL = strSQL + " ADD st_gsusulall DOUBLE DEFAULT 0 AFTER st_gsusulchung, "
                strSQL = strSQL + " ADD st_glabchung DOUBLE DEFAULT 0 AFTER st_glab, "
                strSQL = strSQL + " ADD st_glaball DOUBLE DEFAULT 0 AFTER st_glabchung, "
                strSQL = strSQL + " ADD st_gxraychung DOUBLE DEFAULT 0 AFTER st_gxray, "
                strSQL = strSQL + " ADD st_gxrayall DOUBLE DEFAULT 0 AFTER st_gxraychung, "
                ' The st_gxraychiryo group is new as a whole and is chained from st_bxray in the
                ' same way as the toyak1 group.
                strSQL = strSQL + " ADD st_gxraychiryo DOUBLE DEFAULT 0 AFTER st_bxray, "
                strSQL = strSQL + " ADD st_gxraychiryochung DOUBLE DEFAULT 0 AFTER st_gxraychiryo, "
                strSQL = strSQL + " ADD st_gxraychiryoall DOUBLE DEFAULT 0 AFTER st_gxraychiryochung, "
                strSQL = strSQL + " ADD st_bxraychiryo DOUBLE DEFAULT 0 AFTER st_gxraychiryoall, "

                strSQL = strSQL + " ADD st_gjaeryochung DOUBLE DEFAULT 0 AFTER st_gjaeryo,"
                strSQL = strSQL + " ADD st_gjaeryoall DOUBLE DEFAULT 0 AFTER  st_gjaeryochung,"
                strSQL = strSQL + " ADD st_gihakchung DOUBLE DEFAULT 0 AFTER st_gihak,"
                strSQL = strSQL + " ADD st_gihakall DOUBLE DEFAULT 0 AFTER st_gihakchung,"
                strSQL = strSQL + " ADD st_gjongchung DOUBLE DEFAULT 0 AFTER st_gjong,"
                strSQL = strSQL + " ADD st_gjongall DOUBLE DEFAULT 0 AFTER st_gjongchung,"
                strSQL = strSQL + " ADD st_gbloodchung DOUBLE DEFAULT 0 AFTER st_gblood,"
                strSQL = strSQL + " ADD st_gbloodall DOUBLE DEFAULT 0 AFTER st_gbloodchung,"
                strSQL = strSQL + " ADD st_gctchung DOUBLE DEFAULT 0 AFTER st_gct,"
                strSQL = strSQL + " ADD st_gctall DOUBLE DEFAULT 0 AFTER st_gctchung,"
                strSQL = strSQL + " ADD st_gmrichung DOUBLE DEFAULT 0 AFTER st_gmri,"
                strSQL = strSQL + " ADD st_gmriall DOUBLE DEFAULT 0 AFTER st_gmrichung,"
                ' The st_gpet group is also new as a whole; it follows st_bmri and ends with
                ' st_bpet.
                strSQL = strSQL + " ADD st_gpet DOUBLE DEFAULT 0 AFTER st_bmri,"
                strSQL = strSQL + " ADD st_gpetchung DOUBLE DEFAULT 0 AFTER st_gpet,"
                strSQL = strSQL + " ADD st_gpetall DOUBLE DEFAULT 0 AFTER st_gpetchung,"
                strSQL = strSQL + " ADD st_bpet DOUBLE DEFAULT 0 AFTER st_gpetall,"
                strSQL = strSQL + " ADD st_gsonochung DOUBLE DEFAULT 0 AFTER st_gsono,"
                strSQL = strSQL + " ADD st_gsonoall DOUBLE DEFAULT 0 AFTER st_gsonochung,"
                strSQL = strSQL + " ADD st_gbochung DOUBLE DEFAULT 0 AFTER st_gbo,"
                strSQL = strSQL + " ADD st_gboall DOUBLE DEFAULT 0 AFTER st_gbochung,"
                ' st_bonindex is the only text column this batch adds. It is VARCHAR(2) with the
                ' string default '0', not a numeric 0, so code reading it gets a string.
                strSQL = strSQL + " ADD st_bonindex VARCHAR(2) DEFAULT '0' AFTER st_bsun, "
                ' The np and drg groups chain from st_bonindex, so st_bonindex has to be added
                ' before them in this clause list.
                strSQL = strSQL + " ADD st_gnp DOUBLE DEFAULT 0 AFTER st_bonindex,"
                strSQL = strSQL + " ADD st_gnpchung DOUBLE DEFAULT 0 AFTER st_gnp,"
                strSQL = strSQL + " ADD st_gnpall DOUBLE DEFAULT 0 AFTER st_gnpchung,"
                strSQL = strSQL + " ADD st_bnp DOUBLE DEFAULT 0 AFTER st_gnpall,"
                strSQL = strSQL + " ADD st_gdrg DOUBLE DEFAULT 0 AFTER st_bnp,"
                strSQL = strSQL + " ADD st_gdrgchung DOUBLE DEFAULT 0 AFTER st_gdrg,"
                strSQL = strSQL + " ADD st_gdrgall DOUBLE DEFAULT 0 AFTER st_gdrgchung,"
                strSQL = strSQL + " ADD st_bdrg DOUBLE DEFAULT 0 AFTER st_gdrgall,"

                strSQL = strSQL + " ADD st_gldrgchung DOUBLE DEFAULT 0 AFTER st_gldrg,"
                strSQL = strSQL + " ADD st_gldrgall DOUBLE DEFAULT 0 AFTER st_gldrgchung,"
                strSQL = strSQL + " ADD st_gkitachung DOUBLE DEFAULT 0 AFTER st_gkita,"
                strSQL = strSQL + " ADD st_gkitaall DOUBLE DEFAULT 0 AFTER st_gkitachung,"
                ' st_gasankumak gains only a chung companion; no all column is added for it here
                ' or in CREATE TABLE.
                strSQL = strSQL + " ADD st_gasankumakchung DOUBLE DEFAULT 0 AFTER st_gasankumak,"
                strSQL = strSQL + " ADD st_gchongchung DOUBLE DEFAULT 0 AFTER st_gchong,"
                strSQL = strSQL + " ADD st_gchongall DOUBLE DEFAULT 0 AFTER st_gchongchung,"
                ' st_sanghan is a single column placed after st_daebul, with no companions.
                strSQL = strSQL + " ADD st_sanghan DOUBLE DEFAULT 0 AFTER st_daebul, "
                strSQL = strSQL + " ADD st_ghansisulchung DOUBLE DEFAULT 0 AFTER st_ghansisul,"
                strSQL = strSQL + " ADD st_ghansisulall DOUBLE DEFAULT 0 AFTER st_ghansisulchung,"
                strSQL = strSQL + " ADD st_ghanmulrichung DOUBLE DEFAULT 0 AFTER st_ghanmulri,"
                strSQL = strSQL + " ADD st_ghanmulriall DOUBLE DEFAULT 0 AFTER st_ghanmulrichung,"
                ' The hanchupyak group relies on st_bhanmulri, which the st_ghansisul batch adds.
                strSQL = strSQL + " ADD st_ghanchupyak DOUBLE DEFAULT 0 AFTER st_bhanmulri, "
                strSQL = strSQL + " ADD st_ghanchupyakchung DOUBLE DEFAULT 0 AFTER st_ghanchupyak, "
                strSQL = strSQL + " ADD st_ghanchupyakall DOUBLE DEFAULT 0 AFTER st_ghanchupyakchung, "
                strSQL = strSQL + " ADD st_bhanchupyak DOUBLE DEFAULT 0 AFTER st_ghanchupyakall, "

                ' The amount columns st_chongkumak through st_pregbigup form one chain, each AFTER
                ' the one before it.
                strSQL = strSQL + " ADD st_chongkumak DOUBLE DEFAULT 0 AFTER st_bhanmulri,"
                strSQL = strSQL + " ADD st_boninkumak DOUBLE DEFAULT 0 AFTER st_chongkumak,"
                strSQL = strSQL + " ADD st_chungkumak DOUBLE DEFAULT 0 AFTER st_boninkumak,"
                strSQL = strSQL + " ADD st_jangkumak DOUBLE DEFAULT 0 AFTER st_chungkumak,"
                strSQL = strSQL + " ADD st_jiwonkumak DOUBLE DEFAULT 0 AFTER st_jangkumak,"
                strSQL = strSQL + " ADD st_allkumak DOUBLE DEFAULT 0 AFTER st_jiwonkumak,"
                strSQL = strSQL + " ADD st_bigupkumak DOUBLE DEFAULT 0 AFTER st_allkumak,"
                strSQL = strSQL + " ADD st_allchongkumak DOUBLE DEFAULT 0 AFTER st_bigupkumak,"
                strSQL = strSQL + " ADD st_achongkumak DOUBLE DEFAULT 0 AFTER st_allchongkumak,"
                strSQL = strSQL + " ADD st_bchongkumak DOUBLE DEFAULT 0 AFTER st_achongkumak,"
                strSQL = strSQL + " ADD st_bchungkumak DOUBLE DEFAULT 0 AFTER st_bchongkumak,"
                strSQL = strSQL + " ADD st_pregkumak DOUBLE DEFAULT 0 AFTER st_bchungkumak,"
                ' Every clause but the last ends with a comma. A clause added after st_pregbigup
                ' needs a comma added to this line as well, or MySQL rejects the statement.
                strSQL = strSQL + " ADD st_pregbigup DOUBLE DEFAULT 0 AFTER st_pregkumak"
                DB_EXECUTE(myCon, strSQL, DbName)
            End If
            ' These four columns are appended at the end. MySQL column names are not
            ' case-sensitive, so the later AFTER st_bldrgchong finds the st_bldrgChong column
            ' added here.
            If FieldExist(DbName, tbName, "st_gldrgChong") = False Then
                strSQL = " ALTER TABLE " + DbName + "." + tbName + " "
                strSQL = strSQL + " ADD st_gldrgChong DOUBLE  DEFAULT 0, "
                strSQL = strSQL + " ADD st_gldrgChongchung  DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gldrgChongall  DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_bldrgChong  DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If


            If FieldExist(DbName, tbName, "st_s_jin") = False Then
                ' From here on the ALTER statements name tbName without DbName, so the SQL text
                ' itself resolves the table against whatever database the connection currently has
                ' selected.
                strSQL = " ALTER TABLE " + tbName + " "
                ' Each st_s_ column goes directly after its st_b counterpart. This batch therefore
                ' depends on every earlier batch that created those st_b columns, such as
                ' st_btoyak1, st_bpet, st_bhanchupyak and st_bldrgChong.
                strSQL = strSQL + " ADD st_s_jin DOUBLE DEFAULT 0 AFTER st_bjin, "
                strSQL = strSQL + " ADD st_s_ib DOUBLE DEFAULT 0 AFTER st_bib, "
                strSQL = strSQL + " ADD st_s_diet DOUBLE DEFAULT 0 AFTER st_bdiet, "
                strSQL = strSQL + " ADD st_s_toyak1 DOUBLE DEFAULT 0 AFTER st_btoyak1, "
                strSQL = strSQL + " ADD st_s_toyak2 DOUBLE DEFAULT 0 AFTER st_btoyak2, "
                strSQL = strSQL + " ADD st_s_jusa1 DOUBLE DEFAULT 0 AFTER st_bjusa1, "
                strSQL = strSQL + " ADD st_s_jusa2 DOUBLE DEFAULT 0 AFTER st_bjusa2, "
                strSQL = strSQL + " ADD st_s_machi DOUBLE DEFAULT 0 AFTER st_bmachi, "
                strSQL = strSQL + " ADD st_s_susul DOUBLE DEFAULT 0 AFTER st_bsusul, "
                strSQL = strSQL + " ADD st_s_lab DOUBLE DEFAULT 0 AFTER st_blab, "
                strSQL = strSQL + " ADD st_s_xray DOUBLE DEFAULT 0 AFTER st_bxray, "
                strSQL = strSQL + " ADD st_s_xraychiryo DOUBLE DEFAULT 0 AFTER st_bxraychiryo, "
                strSQL = strSQL + " ADD st_s_jaeryo DOUBLE DEFAULT 0 AFTER st_bjaeryo, "
                strSQL = strSQL + " ADD st_s_ihak DOUBLE DEFAULT 0 AFTER st_bihak, "
                strSQL = strSQL + " ADD st_s_jong DOUBLE DEFAULT 0 AFTER st_bjong, "
                strSQL = strSQL + " ADD st_s_blood DOUBLE DEFAULT 0 AFTER st_bblood, "
                strSQL = strSQL + " ADD st_s_ct DOUBLE DEFAULT 0 AFTER st_bct, "
                strSQL = strSQL + " ADD st_s_mri DOUBLE DEFAULT 0 AFTER st_bmri, "
                strSQL = strSQL + " ADD st_s_pet DOUBLE DEFAULT 0 AFTER st_bpet, "
                strSQL = strSQL + " ADD st_s_sono DOUBLE DEFAULT 0 AFTER st_bsono, "
                strSQL = strSQL + " ADD st_s_bo DOUBLE DEFAULT 0 AFTER st_bbo, "
                strSQL = strSQL + " ADD st_s_kita DOUBLE DEFAULT 0 AFTER st_bkita, "
                strSQL = strSQL + " ADD st_s_hansisul DOUBLE DEFAULT 0 AFTER st_bhansisul, "
                strSQL = strSQL + " ADD st_s_hanmulri DOUBLE DEFAULT 0 AFTER st_bhanmulri, "
                strSQL = strSQL + " ADD st_s_hanchupyak DOUBLE DEFAULT 0 AFTER st_bhanchupyak, "
                strSQL = strSQL + " ADD st_s_ldrg DOUBLE DEFAULT 0 AFTER st_bldrg, "
                strSQL = strSQL + " ADD st_s_np DOUBLE DEFAULT 0 AFTER st_bnp, "
                strSQL = strSQL + " ADD st_s_drg DOUBLE DEFAULT 0 AFTER st_bdrg, "
                strSQL = strSQL + " ADD st_s_ldrgchong DOUBLE DEFAULT 0 AFTER st_bldrgchong, "
                strSQL = strSQL + " ADD st_s_chong DOUBLE DEFAULT 0 AFTER st_bchong, "
                ' The below and wdrg groups carry no AFTER, so their ten columns are appended at
                ' the end in the order listed.
                strSQL = strSQL + " ADD st_gbelow DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gbelowchung DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gbelowall DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_bbelow DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_s_below DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gwdrg DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gwdrgchung DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gwdrgall DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_bwdrg DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_s_wdrg DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' This batch adds two five-column groups, ib1 and ib2, each shaped st_gX, st_gXchung,
            ' st_gXall, st_bX, st_s_X, for ten columns in all. They are appended at the end.
            If FieldExist(DbName, tbName, "st_gib1") = False Then
                strSQL = " ALTER TABLE " + tbName + " "
                strSQL = strSQL + " ADD st_gib1 DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gib1chung DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gib1all DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_bib1 DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_s_ib1 DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gib2 DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gib2chung DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_gib2all DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_bib2 DOUBLE DEFAULT 0, "
                strSQL = strSQL + " ADD st_s_ib2 DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If

            ' Like st_snauto, st_ymd and st_sunapgu, these five cert columns are NOT NULL with no
            ' DEFAULT clause. The other numeric columns default to 0. The same declaration is
            ' repeated in CREATE TABLE.
            If FieldExist(DbName, tbName, "st_g_cert") = False Then
                strSQL = " ALTER TABLE " + tbName + " "
                strSQL = strSQL + " ADD st_g_cert DOUBLE NOT NULL, "
                strSQL = strSQL + " ADD st_g_certchung DOUBLE NOT NULL, "
                strSQL = strSQL + " ADD st_g_certall DOUBLE NOT NULL, "
                strSQL = strSQL + " ADD st_b_cert DOUBLE NOT NULL, "
                strSQL = strSQL + " ADD st_s_cert DOUBLE NOT NULL "
                DB_EXECUTE(myCon, strSQL, DbName)
            End If


            ' Leaving here keeps an existing table from reaching the CREATE TABLE below.
            Exit Sub
        End If

        ' CREATE TABLE declares every column that the ALTER batches add or rename to, with the
        ' same types and defaults, so a new table needs no migration. Column order follows
        ' per-category groups rather than the order the migrations produce. Like the later ALTERs,
        ' it names tbName without DbName.
        strSQL = " CREATE TABLE " & tbName & " ( "
        ' st_snauto is the primary key and has no AUTO_INCREMENT. Each insert must therefore
        ' supply its own value, and a repeated value is rejected by the key.
        strSQL = strSQL + " st_snauto BIGINT NOT NULL, "
        ' st_ymd holds at most eight characters and st_sunapgu at most one. Both are NOT NULL with
        ' no default.
        strSQL = strSQL + " st_ymd VARCHAR(8) NOT NULL, "
        strSQL = strSQL + " st_sunapgu VARCHAR(1) NOT NULL, "
        ' Each category is a run of five columns, st_gX, st_gXchung, st_gXall, st_bX and st_s_X;
        ' for jin that is st_gjin through st_s_jin. This matches the shape the ALTER batches give
        ' older tables.
        strSQL = strSQL + " st_gjin DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjinchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjinall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bjin DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_jin DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gib DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gibchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_giball DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_bib DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_ib DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gdiet DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gdietchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gdietall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bdiet DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_diet DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gtoyak1 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gtoyak1chung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gtoyak1all DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_btoyak1 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_toyak1 DOUBLE DEFAULT 0, "

        ' The toyak2 and jusa2 groups use the names produced by the rename batch, so new and
        ' migrated tables agree on them.
        strSQL = strSQL + " st_gtoyak2 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gtoyak2chung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gtoyak2all DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_btoyak2 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_toyak2 DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gjusa1 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjusa1chung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjusa1all DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bjusa1 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_jusa1 DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gjusa2 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjusa2chung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjusa2all DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bjusa2 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_jusa2 DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gmachi DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gmachichung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gmachiall DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_bmachi DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_machi DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gsusul DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gsusulchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gsusulall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bsusul DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_susul DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_glab DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_glabchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_glaball DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_blab DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_lab DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gxray DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gxraychung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gxrayall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bxray DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_xray DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gxraychiryo DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gxraychiryochung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gxraychiryoall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bxraychiryo DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_xraychiryo DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gjaeryo DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjaeryochung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjaeryoall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bjaeryo DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_jaeryo DOUBLE DEFAULT 0, "

        ' st_g100 and st_b100 form a bare pair with no chung, all or s_ companions. No ALTER batch
        ' adds them.
        strSQL = strSQL + " st_g100 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_b100 DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gihak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gihakchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gihakall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bihak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_ihak DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gjong DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjongchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gjongall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bjong DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_jong DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gct DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gctchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gctall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bct DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_ct DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gmri DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gmrichung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gmriall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bmri DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_mri DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gpet DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gpetchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gpetall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bpet DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_pet DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gsono DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gsonochung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gsonoall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bsono DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_sono DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gbo DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gbochung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gboall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bbo DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_bo DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gblood DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gbloodchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gbloodall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bblood DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_blood DOUBLE DEFAULT 0, "

        ' st_gsun and st_bsun form a bare pair. st_bonindex follows st_bsun here, the same place
        ' the ALTER puts it.
        strSQL = strSQL + " st_gsun DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bsun DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bonindex VARCHAR(2) DEFAULT '0', "
        strSQL = strSQL + " st_gnp DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gnpchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gnpall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bnp DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_np DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gdrg DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gdrgchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gdrgall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bdrg DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_drg DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gldrg DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gldrgchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gldrgall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bldrg DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_ldrg DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gkita DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gkitachung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gkitaall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bkita DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_kita DOUBLE DEFAULT 0, "

        ' These five g/b pairs, numbered 1 to 5, are not touched by any ALTER batch.
        strSQL = strSQL + " st_g1 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_b1 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_g2 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_b2 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_g3 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_b3 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_g4 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_b4 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_g5 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_b5 DOUBLE DEFAULT 0, "

        ' st_incode is text of up to 60 characters, defaulting to ''. The gasan columns that
        ' follow keep the reduced set seen in the migration, with no st_gasankumakall.
        strSQL = strSQL + " st_incode VARCHAR(60) DEFAULT '', "
        strSQL = strSQL + " st_inkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gasanyul DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gasankumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gasankumakchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gchong DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gchongchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gchongall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bchong DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_chong DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gbon DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bbon DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bchung DOUBLE DEFAULT 0, "
        ' st_ilsu is the only integer column. Its INT(4) sets a MySQL display width, not a limit
        ' on the stored range.
        strSQL = strSQL + " st_ilsu INT(4) DEFAULT 0, "
        strSQL = strSQL + " st_daebul DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_sanghan DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_etc1 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_etc2 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_etc3 DOUBLE DEFAULT 0, "
        ' Unlike the numeric st_etc1 to st_etc3, st_etc4 and st_etc5 are text of up to 255
        ' characters, defaulting to ''.
        strSQL = strSQL + " st_etc4 VARCHAR(255) DEFAULT '', "
        strSQL = strSQL + " st_etc5 VARCHAR(255) DEFAULT '', "
        strSQL = strSQL + " st_drugmargin DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_schong DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_ghansisul DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_ghansisulchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_ghansisulall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_ghanmulri DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_ghanmulrichung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_ghanmulriall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bhansisul DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_hansisul DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bhanmulri DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_hanmulri DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_ghanchupyak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_ghanchupyakchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_ghanchupyakall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bhanchupyak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_hanchupyak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_chongkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_boninkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_chungkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_jangkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_jiwonkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_allkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bigupkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_allchongkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_achongkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bchongkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bchungkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_pregkumak DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_pregbigup DOUBLE DEFAULT 0, "

        ' The ldrgChong names mix cases while st_s_ldrgchong is lower case. MySQL treats column
        ' names case-insensitively, so queries can use either spelling.
        strSQL = strSQL + " st_gldrgChong DOUBLE  DEFAULT 0, "
        strSQL = strSQL + " st_gldrgChongchung  DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gldrgChongall  DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bldrgChong  DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_ldrgchong DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gbelow DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gbelowchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gbelowall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bbelow DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_below DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gwdrg DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gwdrgchung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gwdrgall DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bwdrg DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_wdrg DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gib1 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gib1chung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gib1all DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bib1 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_ib1 DOUBLE DEFAULT 0, "

        strSQL = strSQL + " st_gib2 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gib2chung DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_gib2all DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_bib2 DOUBLE DEFAULT 0, "
        strSQL = strSQL + " st_s_ib2 DOUBLE DEFAULT 0, "

        ' These NOT NULL cert columns carry no default, as in the matching ALTER batch.
        strSQL = strSQL + " st_g_cert DOUBLE NOT NULL, "
        strSQL = strSQL + " st_g_certchung DOUBLE NOT NULL, "
        strSQL = strSQL + " st_g_certall DOUBLE NOT NULL, "
        strSQL = strSQL + " st_b_cert DOUBLE NOT NULL, "
        ' Every column line, including this last one, ends with a comma, because the PRIMARY KEY
        ' clause closes the list.
        strSQL = strSQL + " st_s_cert DOUBLE NOT NULL, "

        ' The first closing parenthesis ends the key column list and the second ends the column
        ' definitions.
        strSQL = strSQL + " PRIMARY KEY ( st_snauto ))  "

        ' When WSREC.DBEtc equals "4", the same CREATE text is handed to
        ' _dbEngineService.AppendEngineQuery before it is executed. For any other value only
        ' DB_EXECUTE sees it, and the ALTER path never makes this call.
        If WSREC.DBEtc = "4" Then
            _dbEngineService.AppendEngineQuery(strSQL)
        End If

        ' The CREATE runs on every path that reaches this point, whatever DBEtc holds.
        DB_EXECUTE(myCon, strSQL, DbName)

    End Sub

End Class
