Imports System.Text
Imports MiteNor.basConst

''' <summary>
''' A source folder of the older version, written through the program's Access connection: MaskList.ap,
''' the lists 得意先 and 仕入先 (得意先 refers to 仕入先 through hSubMask1) and the support file SytemexHjy.ap.
''' </summary>
Friend Module OldData

    Friend ReadOnly Lists As String() = {"得意先", "仕入先"}
    ''' <summary>
    ''' Shared by HrImg001 and, after ImgSect, by HrLst001, with 46 columns. A name with no type
    ''' after it becomes Text(255) in T. Rows give only the first 13 values, so T pads the other 33
    ''' with Null.
    ''' </summary>
    Private ReadOnly Img As String = "ImgTop Long,ImgLeft Long,ImgHeight Long,ImgWidth Long,ImgFontName,ImgFontSize Long,ImgDataNo Long,ImgImg,ImgAlign,ImgText," &
        "ImgHenpei,ImgKakudo,ImgBold Bit,ImgCol,ImgBox,ImgPich,ImgLine,ImgHuka,ImgSiki,ImgBatp,ImgBahe,ImgBaelwi,ImgBaelri,ImgBabawi,ImgBabari,ImgBagap,ImgBart," &
        "ImgBacc,ImgBamsmd,ImgBamshe,ImgBamswi,ImgBamsft,ImgBacs,ImgBabr,ImgBacp,ImgBafl,ImgBasted,ImgBaybpt,ImgBaQRmd,ImgBaQRtp,ImgBaQRlv,ImgBaQRms," &
        "ImgFormat,ImgItalic,ImgUnderL,ImgStrike"
    ''' <summary>
    ''' Two blocks of eight printer settings, the second block suffixed 2. They are appended to the
    ''' columns of HrSysReport and HrSysList, so each row of those tables ends with 16 values for
    ''' them.
    ''' </summary>
    Private ReadOnly Printer As String = "PrnName,PapName,BinName,MrgTop Long,MrgLeft Long,PrnOrien Long,PaperX Long,PaperY Long," &
        "PrnName2,PapName2,BinName2,MrgTop2 Long,MrgLeft2 Long,PrnOrien2 Long,PaperX2 Long,PaperY2 Long"

    ''' <summary>
    ''' src must already exist. Each Db call repoints the shared PD_connection_DATA, so once Make
    ''' returns its connection string names SytemexHjy.ap, the last file written.
    ''' </summary>
    Friend Sub Make(src As String)
        ' The list names go one per line in Shift_JIS, 得意先 first, and each name is also the base
        ' name of the <name>.mdb that the loop below builds.
        File.WriteAllLines(Path.Combine(src, "MaskList.ap"), Lists, Encoding.GetEncoding("shift_jis"))
        For Each l In Lists
            ' Only 得意先 gets hSubMask1 = '1仕入先'; for 仕入先 it is Null. The two .mdb files are
            ' otherwise identical apart from DataName.
            Db(Path.Combine(src, l & ".mdb"),
               T("HrSystem", "VerNo,DataName,DataNo Long,PublNo Long,Repname,PrintCnt,NnsNo,NNsCD,SubMaskLin Long,SubMaskTate Long,SubMaskYoko Long," &
                 "wExeCount Long,findDaCk Long,hSortSet,hSubMask1,hSubMask2,hSubMask3",
                 "'2.1','" & l & "',2,1,'DataF1',Null,'DataF2',Null,3,30,40,5,Null,'1'," & If(l = "得意先", "'1仕入先'", "Null")),
               T("HrSysMask", "HrFieldNo Long,HrFieldName,HrFieldType,HrFieldLeng Long,HrFieldIme,HrFieldDef,HrFieldFormat,HrFieldAble,HrFieldSection,HrFieldFind,HrFieldDnp Bit",
                 "1,'名前','テキスト',20,Null,Null,Null,Null,Null,Null,False", "2,'住所','テキスト',40,Null,Null,Null,'住所5',Null,Null,False",
                 "3,'金額','数値',8,Null,Null,Null,Null,Null,Null,False", "4,'品名','テキスト',10,Null,Null,Null,Null,Null,Null,True"),
               T("MstData", "DataNo Long,DataF1,DataF2,DataF3 Double", "1,'山田','東京',100", "2,'佐藤','大阪',250.5"),
               T("NifData", "PublNo Long,DataNo Long,DataF1,DataF2,DataF3 Double", "1,2,'佐藤','大阪',250.5"),
               T("MstDnp", "DataNoS Long,LineNo Long,DataF4", "1,1,'りんご'", "1,2,'みかん'"),
               T("DnpData", "PublNoS Long,DataNoS Long,LineNo Long,DataF4", "1,2,1,'ぶどう'"),
               T("HrSysKeisan", "SumID Counter,Siki,Keka,RecCk Bit", "1,'[03]*2','[03]',True"),
               T("HrSysInOut", "InOutNo Long,InOutName,InOutType,InOutFdNo,InOutSbNo Long,InOutKbn,InOutKNm", "0,'chekName',Null,Null,Null,Null,Null",
                 "1,'名前','Text','DataF1',0,Null,Null", "2,'番号','Text','DataNo',0,Null,Null"),
               T("HrSysReport", "RepNo Long,RepName,RepPcnt Long,RepRec Bit,hRecNam,hNextNo Long,hNextCk Bit,Renban Bit,RepNns Bit,LstKbn,hClass0,LblTate,LblYoko,PitTate,PitYoko," & Printer,
                 "1,'宛名',1,False,Null,Null,False,False,False,0,0,1,1,5000,9000,'PDF','A4',Null,500,600,1,21000,29700,'PDF','B5',Null,700,800,2,18200,25700"),
               T("HrImg001", Img, "567,1134,400,2000,'ＭＳ 明朝',12,1001,Null,0,'名前',100,0,False"),
               T("HrSysList", "RepNo Long,RepName,LstKbn,hClass0,AllHed,AllFut,PagHed,PagFut,LagHed,LagFut,MidHed,MidFut,SmlHed,SmlFut,Meisai,LagFld,LagChk Bit," &
                 "MidFld,MidChk Bit,SmlFld,SmlChk Bit,SumFld1,SumFld2,SumFld3," & Printer,
                 "1,'一覧',1,0,500,0,500,0,0,0,0,0,0,0,400,'DataF2',True,Null,False,Null,False,'DataF3',Null,Null,'PDF','A4',Null,800,600,2,21000,29700,'PDF','B5',Null,800,600,1,18200,25700"),
               T("HrLst001", "ImgSect Long," & Img, "5,0,567,300,2000,'ＭＳ 明朝',10,1001,Null,0,'名前',100,0,False"))
        Next
        ' Despite its .ap extension this is built as an Access database through Db, like the .mdb
        ' files.
        Db(Path.Combine(src, "SytemexHjy.ap"),
           T("HrSysMemo", "MemID Long,MemText,MemImg", "1,'会社名',Null", "2,Null,Null"),
           T("Sansyo", "SanKNo Long,SanKNam," & String.Join(",", Enumerable.Range(1, 30).Select(Function(n) "SanTxt" & n.ToString("00"))) & ",SanID Counter",
             "1,'地区','北'"),
           T("Sentaku", "SenKNo Long,SenKNam,SenNo Long,SenText,SenID Counter", "1,'区分',1,'法人',1", "1,'区分',2,'個人',2"))
    End Sub

    ' CREATE TABLE and INSERT statements for a table: a column without a type is Text(255), a row's missing values are Null.
    Private Function T(name As String, cols As String, ParamArray rows As String()) As String()
        Dim c = cols.Split(","c)
        ' Missing values are counted by splitting on plain commas, so a quoted value must not
        ' contain a comma. In Sansyo there are 33 columns (2 + SanTxt01–30 + SanID) and the row
        ' "1,'地区','北'" has 3 values, so 30 ",Null" are appended.
        Return {"CREATE TABLE " & name & " (" & String.Join(",", c.Select(Function(x) If(x.Contains(" "), x, x & " Text(255)"))) & ")"}.
            Concat(rows.Select(Function(r) "INSERT INTO " & name & " VALUES (" & r & String.Concat(Enumerable.Repeat(",Null", c.Length - r.Split(","c).Length)) & ")")).ToArray()
    End Function

    ' A new Access file (the stand-in makes it from an empty file) filled through PD_connection_DATA.
    Private Sub Db(file As String, ParamArray tables As String()())
        ' Writing zero bytes creates the file or empties an existing one before it is opened as a
        ' database.
        IO.File.WriteAllBytes(file, {})
        PD_connection_DATA.ConnectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & file
        ' The command is taken from the shared connection after its connection string is set, and
        ' it is kept in the shared PD_command_DATA.
        PD_command_DATA = PD_connection_DATA.CreateCommand
        PD_connection_DATA.Open()
        ' Tables run in the order given, and each CREATE TABLE runs before its own INSERTs.
        For Each s In tables.SelectMany(Function(x) x)
            PD_command_DATA.CommandText = s
            PD_command_DATA.ExecuteNonQuery()
        Next
        ' Closed before the next Db call reassigns the connection string.
        PD_connection_DATA.Close()
    End Sub

End Module
