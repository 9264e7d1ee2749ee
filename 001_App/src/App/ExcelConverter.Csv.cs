/*
 * Moves sheet data between a C1Excel workbook and line-based text files written in a single
 * configured encoding. ImportSheetsFromReader reads repeated blocks from a reader into new sheets:
 * a prefixed sheet-name line, a row-count line, a prefixed header line, then records. The export
 * methods write blocks of a similar shape, and each ends a block with a blank line. Importing
 * places the header at sheet row 1 and records from row 2, starting at column 1.
 * ExportWorkbookSheets reads sheets back from the same positions. The export methods fill the
 * caller's tagDict with keys of sheet name plus a 1-based row number, then read those keys back
 * while writing, so the dictionary must not already hold them. Sheets fetched for export are first
 * reloaded from the FilePath field.
 */
using C1.C1Excel;
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Collections.Generic;

namespace App
{
    partial class ExcelConverter
    {
        #region CSV読み込み関連

        /// <summary>
        /// CSV読み込み
        /// </summary>
        /// <param name="Excel"></param>
        /// <param name="sr"></param>
        /// <param name="sheetNo"></param>
        private static void ImportSheetsFromReader(C1.C1Excel.C1XLBook Excel, System.IO.StreamReader sr, int sheetNo)
        {

            // Each pass of this loop consumes one whole block, and reading continues until the
            // stream is exhausted. Any block left incomplete at the end of the stream is therefore
            // read as if it were complete.
            while (sr.Peek() >= 0)
            {
                string readData;
                //シート追加・ファイル名設定
                readData = sr.ReadLine();
                // The first two characters of the name line are dropped, so a name line shorter
                // than two characters throws.
                readData = readData.Substring(2); //CSVについているインデックスをトリム
                Excel.Sheets.Add(readData);

                readData = sr.ReadLine();
                string[] strDataArr = readData.Split(',');
                // Only the first comma-separated field of the count line is used. It must parse as
                // an integer, or Int32.Parse throws.
                int rowSize = Int32.Parse(strDataArr[0]);
                readData = sr.ReadLine();
                readData = readData.Substring(2); //CSVについているインデックスをトリム
                // The header fields become the first contents of tagData, which is reused as the
                // per-row buffer for every later row of this sheet.
                string[] tagData = readData.Split(',');

                //行追加
                sheetNo++;
                // sheetNo is incremented before indexing, so the caller must pass the index just
                // before the sheet Add created, e.g. 2 when the new sheet lands at index 3.
                // Because sheetNo is passed by value, later blocks keep counting from this local
                // copy.
                XLSheet sheet = Excel.Sheets[sheetNo];

                // Sheets with either of two specific names take the branch that substitutes
                // certain cell texts. Every other sheet gets the same layout with values copied
                // verbatim.
                bool isTmp = false;
                if ((sheet.Name == (string)StringDecoder.DecodeText2852Len8()) ||
                    (sheet.Name == (string)StringDecoder.DecodeText2764Len8()))
                {
                    isTmp = true;
                }
                switch (isTmp)
                {
                    case true:
                        //テキストからデータ読み込み
                        for (int sheetRow = 0; sheetRow < rowSize + 1; sheetRow++)
                        {
                            for (int iLoop = 0; iLoop < tagData.Length; iLoop++)
                            {
                                // A field equal to the first marker is replaced in any column. The
                                // second replacement is skipped in column 0, so the first column
                                // always keeps its raw text.
                                if (tagData[iLoop] == (string)StringDecoder.DecodeText282Len2())
                                {
                                    sheet[1 + sheetRow, 1 + iLoop].Value = StringDecoder.DecodeText2746Len4();
                                }
                                else if (tagData[iLoop] == (string)StringDecoder.DecodeText314Len2() && iLoop != 0)
                                {
                                    sheet[1 + sheetRow, 1 + iLoop].Value = StringDecoder.DecodeText358Len2();
                                }
                                else
                                {
                                    sheet[1 + sheetRow, 1 + iLoop].Value = tagData[iLoop];
                                }
                                // Row 0 is styled across every column: NormalStyle is set first
                                // and then overwritten with HeaderStyle. In data rows, every
                                // column except the last gets NormalStyle.
                                if ((sheetRow == 0) || (iLoop != tagData.Length - 1))
                                {//タグの行の最後以外はセルの装飾する
                                    sheet[1 + sheetRow, 1 + iLoop].Style = NormalStyle;
                                    if (sheetRow == 0)
                                    {//タグの行
                                        sheet[1 + sheetRow, 1 + iLoop].Style = HeaderStyle;
                                    }
                                }
                            }

                            //csvファイルのループ部分を行単位で読み込んで、セルに格納する
                            readData = sr.ReadLine();
                            // The loop writes tagData first and reads afterwards, so pass r writes
                            // the record parsed in pass r−1. The rowSize+1 passes read rowSize+1
                            // lines, and the last read takes in the block's trailing line. An
                            // empty line leaves tagData unchanged, so the previous row's values
                            // are written again.
                            if (readData != "")
                            {//値が入っている場合
                                // Record format is "result,length text,v1,v2…". For "OK,5
                                // hello,a,b": resultValue "OK", rest "5 hello,a,b", lengthStr "5",
                                // rest "hello,a,b", value "a,b", text "hello". The length prefix
                                // lets the text contain commas.
                                string resultValue = readData.Substring(0, readData.IndexOf(','));
                                readData = readData.Substring(resultValue.Length + 1);
                                string lengthStr = readData.Substring(0, readData.IndexOf(' '));
                                readData = readData.Substring(lengthStr.Length + 1);
                                string value = readData.Substring(Int32.Parse(lengthStr) + 1);
                                readData = readData.Substring(0, Int32.Parse(lengthStr));

                                string[] strGetData = value.Split(',');
                                // tagData should hold the result, the text and every value, i.e.
                                // strGetData.Length + 2 slots. When the count differs, the array
                                // is lengthened by exactly one slot before being refilled.
                                if (tagData.Length != strGetData.Length + 2)
                                {
                                    Array.Resize(ref tagData, tagData.Length + 1);
                                }

                                tagData[0] = resultValue;
                                tagData[1] = readData;
                                for (int iLoop = 2; iLoop < tagData.Length; iLoop++)
                                {
                                    tagData[iLoop] = strGetData[iLoop - 2];
                                }
                            }
                        }
                        break;
                    // This is the same reading and parsing loop as above, but cell values are
                    // copied with no substitution.
                    case false:
                        //テキストからデータ読み込み
                        for (int sheetRow = 0; sheetRow < rowSize + 1; sheetRow++)
                        {
                            for (int iLoop = 0; iLoop < tagData.Length; iLoop++)
                            {
                                sheet[1 + sheetRow, 1 + iLoop].Value = tagData[iLoop];
                                if ((sheetRow == 0) || (iLoop != tagData.Length - 1))
                                {//タグの行の最後以外はセルの装飾する
                                    sheet[1 + sheetRow, 1 + iLoop].Style = NormalStyle;
                                    if (sheetRow == 0)
                                    {//タグの行
                                        sheet[1 + sheetRow, 1 + iLoop].Style = HeaderStyle;
                                    }
                                }
                            }

                            //csvファイルのループ部分を行単位で読み込んで、セルに格納する
                            readData = sr.ReadLine();
                            if (readData != "")
                            {//値が入っている場合
                                string resultValue = readData.Substring(0, readData.IndexOf(','));
                                readData = readData.Substring(resultValue.Length + 1);
                                string lengthStr = readData.Substring(0, readData.IndexOf(' '));
                                readData = readData.Substring(lengthStr.Length + 1);
                                string value = readData.Substring(Int32.Parse(lengthStr) + 1);
                                readData = readData.Substring(0, Int32.Parse(lengthStr));

                                string[] strGetData = value.Split(',');
                                if (tagData.Length != strGetData.Length + 2)
                                {
                                    Array.Resize(ref tagData, tagData.Length + 1);
                                }

                                tagData[0] = resultValue;
                                tagData[1] = readData;
                                for (int iLoop = 2; iLoop < tagData.Length; iLoop++)
                                {
                                    tagData[iLoop] = strGetData[iLoop - 2];
                                }
                            }
                        }
                        break;
                }
            }

            // The reader supplied by the caller is closed here, so it cannot be used after the
            // call returns.
            sr.Close();
        }
        #endregion

        #region CSV作成関連
        /// <summary>
        /// CSV作成
        /// </summary>
        /// <param name="rowSize"></param>
        /// <param name="pathName"></param>
        /// <param name="tagDict"></param>
        /// <param name="commentDict"></param>
        /// <param name="valueDict"></param>
        /// <param name="tagLengthDict"></param>
        /// <param name="headerDict"></param>
        /// <param name="tagPositionDict"></param>
        /// <param name="fileName"></param>
        /// <param name="sheetName"></param>
        /// <param name="sheetNo"></param>
        /// <param name="pgbar"></param>
        private static void ExportRecordsWithProgress(int rowSize, string pathName, Dictionary<string, string> tagDict, Dictionary<string, string> commentDict, Dictionary<string, string> valueDict, Dictionary<string, int> tagLengthDict, Dictionary<string, string> headerDict, Dictionary<string, int> tagPositionDict, string fileName, string sheetName, ref string sheetNo, ProgressBar pgbar)
        {
            // pgbarNum holds the last whole step already reported, so the bar is only updated when
            // the integer part of the computed amount changes.
            int pgbarNum = 0;
            double pgbarCalcAmount = 0;
            ProgressForm.StepProgress(ref pgbar, 50);

            // The target file is overwritten, not appended to, using an encoding looked up by
            // name.
            StreamWriter sw = new StreamWriter(pathName, false, System.Text.Encoding.GetEncoding((string)StringDecoder.DecodeText2344Len18()));

            // The file starts with one fixed line followed by the record count. Each record then
            // adds exactly eight lines: file name, tag, sheet name, comment, fixed comment, value,
            // fixed value and position text.
            sw.WriteLine((string)StringDecoder.DecodeText2064Len22());
            sw.WriteLine(rowSize);
            for (int i = 1; i <= rowSize; i++)
            {
                // Tag, comment and value share one key prefix plus the 1-based index. Every key
                // from 1 to rowSize must exist, or the lookup throws KeyNotFoundException.
                string tag = tagDict[string.Concat(StringDecoder.DecodeText2396Len14(), i)];
                string comment = commentDict[string.Concat(StringDecoder.DecodeText2396Len14(), i)];
                string fixedComment = (string)StringDecoder.DecodeText1580Len22();
                string value = valueDict[string.Concat(StringDecoder.DecodeText2396Len14(), i)];
                string valueFixed = (string)StringDecoder.DecodeText1184Len16();
                // Position and length come from a second dictionary pair keyed with a different
                // prefix plus the same index.
                int tagPosition = tagPositionDict[string.Concat(StringDecoder.DecodeText1730Len10(), i)];
                string positionText = string.Concat(tagPosition, StringDecoder.DecodeText808Len2());
                int tagLengthFromFirst = tagLengthDict[string.Concat(StringDecoder.DecodeText1730Len10(), i)];

                sw.WriteLine(fileName); //ファイル名は直接指定
                sw.WriteLine(tag);
                sw.WriteLine(sheetName);
                sw.WriteLine(comment);

                // A non-zero length appends one indexed fragment per position to the fixed
                // comment. For length 3, fragments for 1, 2 and 3 are appended, and the value gets
                // the prefix "3" plus the separator. A zero length replaces the dictionary value
                // with a constant.
                if (tagLengthFromFirst != 0)
                {
                    string str = null;
                    for (int l = 1; l <= tagLengthFromFirst; l++)
                    {
                        str = string.Concat(str, StringDecoder.DecodeText1446Len30(), l, StringDecoder.DecodeText1198Len10(), l, StringDecoder.DecodeText1106Len20(), l, StringDecoder.DecodeText906Len10(), l, StringDecoder.DecodeText894Len12(), l, StringDecoder.DecodeText808Len2());
                    }
                    fixedComment = (string)StringDecoder.DecodeText1580Len22() + str;
                    value = string.Concat(tagLengthFromFirst, StringDecoder.DecodeText808Len2(), value);
                }
                else
                {
                    value = (string)StringDecoder.DecodeText806Len4();
                }
                sw.WriteLine(fixedComment);
                sw.WriteLine(value);

                // Export covers the 80–100 range of the bar. For rowSize 40, i=2 gives 1.0 and the
                // bar goes to 81, i=3 gives 1.5 and nothing changes, and i=40 gives 20 and the bar
                // goes to 100. With rowSize 0 the loop body never runs, so no division by zero
                // occurs.
                pgbarCalcAmount = 20 / (double)rowSize;
                pgbarCalcAmount *= i;
                if (pgbarNum != (int)pgbarCalcAmount)
                {
                    pgbarNum = (int)pgbarCalcAmount;
                    ProgressForm.StepProgress(ref pgbar, 80 + (int)pgbarCalcAmount);
                }

                // A non-zero position appends one indexed fragment per slot to the fixed value.
                // Only then is the header dictionary consulted, so its key is needed only for
                // records with a position.
                if (tagPosition != 0)
                {
                    for (int j = 1; j <= tagPosition; j++)
                    {
                        valueFixed = string.Concat(valueFixed, StringDecoder.DecodeText1024Len8(), j, StringDecoder.DecodeText906Len10(), j, StringDecoder.DecodeText894Len12(), j, StringDecoder.DecodeText808Len2());
                    }
                    positionText = positionText + headerDict[string.Concat(StringDecoder.DecodeText2404Len6(), i)];
                }

                sw.WriteLine(valueFixed);
                sw.WriteLine(positionText);
            }
            // After the writer is closed, the bar is forced to 100 whether or not the last step
            // reached it.
            sw.Close();
            ProgressForm.StepProgress(ref pgbar, 100);
        }
        /// <summary>
        /// Counts consecutive rows from row 4 downward in which column 1, or failing that column 3,
        /// holds a value, and adds that count to rowSize. Rows 4–6 filled and row 7 empty gives k=4
        /// at exit and adds 3. The value is added to whatever rowSize already holds.
        /// </summary>
        private static void CountSheetRows(XLSheet sheet, ref int rowSize)
        {
            int k = 0;
            string test = (string)StringDecoder.DecodeText314Len2();

            //ユーザーからの入力ファイルのうち、ないデータは無視する
            while (test != null)
            {
                //終了チェック
                if (sheet[4 + k, 1].Value == null)
                {
                    // Column 3 is checked only when column 1 is empty. A row stops the scan only
                    // when both columns are empty.
                    if (sheet[4 + k, 3].Value == null)
                    {
                        test = null;
                    }
                    else
                    {
                        test = sheet[4 + k, 3].Value.ToString();
                    }
                }
                else
                {
                    test = sheet[4 + k, 1].Value.ToString();
                }
                k += 1;
            }
            // k is one past the last filled row because the empty row that ended the loop was also
            // counted, hence k − 1.
            rowSize = rowSize + (k - 1);
        }
        /// <summary>
        /// 型番情報作成
        /// </summary>
        /// <param name="Excel"></param>
        /// <param name="pathName"></param>
        /// <param name="tagDict"></param>
        private static void ExportSheetDefinitions(C1.C1Excel.C1XLBook Excel, string pathName, Dictionary<string, string> tagDict)
        {
            // When no sheet has this name, the method returns without creating or touching the
            // output file.
            XLSheet sheet = FindSheetByName(Excel, (string)StringDecoder.DecodeText2852Len8());

            if (sheet != null)
            {
                string SheetName = sheet.Name;
                string test = null;

                string typeText;
                string kindName;
                string typePart;
                string flag;
                string[] type;
                double num1;
                double num2;
                double num3;
                double num4;
                // Column 10 holds the row key and column 11 holds the type text. Rows are read
                // from sheet row 2, offset by the number of hit rows plus skipped rows.
                int k = 10;
                int rowSize = 0;
                int skipped = 0;
                bool isHit;
                do
                {
                    kindName = "";
                    flag = "";
                    num1 = 0;
                    num2 = 0;
                    num3 = 0;
                    num4 = 0;
                    isHit = false;

                    // An empty key cell in column 10 ends the scan immediately, independent of the
                    // column-1 check at the bottom of the loop.
                    if ((sheet[2 + rowSize + skipped, k].Text == null) || (sheet[2 + rowSize + skipped, k].Text == ""))
                    {
                        break;
                    }

                    typeText = sheet[2 + rowSize + skipped, k + 1].Text;
                    // Type texts without the marker string never become hits, and such rows are
                    // counted as skipped.
                    if (typeText.Contains((string)StringDecoder.DecodeText1740Len2()))
                    {
                        if (typeText.StartsWith((string)StringDecoder.DecodeText510Len12()))
                        {
                            flag = (string)StringDecoder.DecodeText36Len2();
                            if (typeText.StartsWith((string)StringDecoder.DecodeText1504Len22()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText1504Len32()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText1208Len26()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText974Len26()))
                            {
                                // The numeric part starts three characters before the marker; a
                                // marker at index 12 gives a substring from index 9. A marker
                                // earlier than index 3 makes Substring throw.
                                typePart = typeText.Substring(typeText.IndexOf((string)StringDecoder.DecodeText1740Len2()) - 3);
                                type = typePart.Split('*');

                                // In this prefix group, exactly four '*'-separated parts are
                                // required. Any other count leaves the row unmatched. The kind
                                // checks run in order and the first matching prefix wins.
                                if (type.Length == 4)
                                {
                                    if (typeText.StartsWith((string)StringDecoder.DecodeText1504Len32()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText1092Len14();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText1504Len22()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText308Len6();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText1208Len26()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText684Len4();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText974Len26()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText660Len4();
                                    }
                                    // A part that does not parse leaves its number at 0 instead of
                                    // failing the row, because TryParse sets the out value to 0 on
                                    // failure.
                                    double.TryParse(type[0], out num1);
                                    double.TryParse(type[1], out num2);
                                    double.TryParse(type[2], out num3);
                                    double.TryParse(type[3], out num4);

                                    isHit = true;
                                }
                            }
                            else if (typeText.StartsWith((string)StringDecoder.DecodeText510Len18()) ||
                                     typeText.StartsWith((string)StringDecoder.DecodeText510Len28()))
                            {
                                if (typeText.StartsWith((string)StringDecoder.DecodeText510Len28()))
                                {
                                    kindName = (string)StringDecoder.DecodeText284Len16();
                                }
                                else if (typeText.StartsWith((string)StringDecoder.DecodeText510Len18()))
                                {
                                    kindName = (string)StringDecoder.DecodeText0Len8();
                                }

                                typePart = typeText.Substring(typeText.IndexOf((string)StringDecoder.DecodeText1740Len2()) - 3);
                                type = typePart.Split('*');

                                // Two-part forms fill only num1 and num3, so num2 and num4 stay at
                                // the 0 set at the top of the loop.
                                if (type.Length == 2)
                                {
                                    double.TryParse(type[0], out num1);
                                    double.TryParse(type[1], out num3);
                                    isHit = true;
                                }
                            }
                        }
                        else if (typeText.StartsWith((string)StringDecoder.DecodeText68Len12()))
                        {
                            // This second prefix group sets a different flag but follows the same
                            // pattern: four-part forms fill all four numbers, and two-part forms
                            // fill num1 and num3.
                            flag = (string)StringDecoder.DecodeText2110Len2();
                            if (typeText.StartsWith((string)StringDecoder.DecodeText1050Len28()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText1050Len22()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText2486Len26()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText664Len20()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText2118Len28()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText1864Len22()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText1758Len28()) ||
                                typeText.StartsWith((string)StringDecoder.DecodeText1646Len22()))
                            {
                                typePart = typeText.Substring(typeText.IndexOf((string)StringDecoder.DecodeText1740Len2()) - 3);
                                type = typePart.Split('*');

                                if (type.Length == 4)
                                {
                                    if (typeText.StartsWith((string)StringDecoder.DecodeText1050Len28()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText1482Len22();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText1050Len22()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText308Len6();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText2486Len26()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText1308Len18();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText664Len20()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText10Len2();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText2118Len28()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText2818Len34();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText1864Len22()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText854Len18();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText1758Len28()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText740Len34();
                                    }
                                    else if (typeText.StartsWith((string)StringDecoder.DecodeText1646Len22()))
                                    {
                                        kindName = (string)StringDecoder.DecodeText538Len18();
                                    }
                                    double.TryParse(type[0], out num1);
                                    double.TryParse(type[1], out num2);
                                    double.TryParse(type[2], out num3);
                                    double.TryParse(type[3], out num4);

                                    isHit = true;
                                }
                            }
                            else if (typeText.StartsWith((string)StringDecoder.DecodeText320Len24()) ||
                                     typeText.StartsWith((string)StringDecoder.DecodeText174Len18()))
                            {
                                if (typeText.StartsWith((string)StringDecoder.DecodeText320Len24()))
                                {
                                    kindName = (string)StringDecoder.DecodeText0Len24();
                                }
                                else if (typeText.StartsWith((string)StringDecoder.DecodeText174Len18()))
                                {
                                    kindName = (string)StringDecoder.DecodeText0Len8();
                                }

                                typePart = typeText.Substring(typeText.IndexOf((string)StringDecoder.DecodeText1740Len2()) - 3);
                                type = typePart.Split('*');

                                if (type.Length == 2)
                                {
                                    double.TryParse(type[0], out num1);
                                    double.TryParse(type[1], out num3);
                                    isHit = true;
                                }
                            }
                        }
                    }

                    // The flag may already be set for a row that is not a hit. The row is still
                    // skipped, and the flag is reset on the next pass.
                    if (isHit)
                    {
                        string writeData = (string)StringDecoder.DecodeText2660Len62();
                        // The format string receives eight arguments in order: key cell, type
                        // text, flag, kind, then num1 to num4.
                        test = String.Format(writeData, sheet[2 + rowSize + skipped, k].Text, typeText, flag, kindName, num1, num2, num3, num4);

                        // rowSize counts only hit rows; the row offset is rowSize plus the
                        // number of skipped non-matching rows.
                        rowSize += 1;

                        tagDict.Add(SheetName + rowSize, test);
                    }
                    else
                    {
                        skipped += 1;
                    }

                    // A non-matching row is skipped; reading ends at the first row whose column 1
                    // is empty.
                    test = sheet[2 + rowSize + skipped, 1].Text;
                } while (test != null);

                // The file is written only after the scan, so the record count on the second line
                // is final. Records are written in hit order, 1 to rowSize.
                StreamWriter sw = new StreamWriter(pathName, false, System.Text.Encoding.GetEncoding((string)StringDecoder.DecodeText2344Len18()));

                sw.WriteLine((string)StringDecoder.DecodeText564Len4() + SheetName);
                sw.WriteLine(rowSize);
                // A fixed header line sits between the count and the records, matching the
                // three-line block head that ImportSheetsFromReader expects.
                sw.WriteLine((string)StringDecoder.DecodeText2284Len50());
                for (int i = 1; i <= rowSize; i++)
                {
                    sw.WriteLine(tagDict[SheetName + i]);
                }
                sw.WriteLine("");
                sw.Close();
            }
        }

        #endregion
        #region シート出力関連
        /// <summary>
        /// 全シート出力
        /// </summary>
        /// <param name="Excel"></param>
        /// <param name="pathName"></param>
        /// <param name="tagDict"></param>
        private static void ExportWorkbookSheets(C1.C1Excel.C1XLBook Excel, string pathName, Dictionary<string, string> tagDict)
        {
            XLSheet sheet;
            // All qualifying sheets go into one file, one block per sheet, in workbook order.
            StreamWriter sw = new StreamWriter(pathName, false, System.Text.Encoding.GetEncoding((string)StringDecoder.DecodeText2344Len18()));
            for (int i1 = 0; i1 < Excel.Sheets.Count; i1++)
            {
                // Sheets with any of these four names are skipped entirely.
                if ((Excel.Sheets[i1].Name != (string)StringDecoder.DecodeText264Len2()) &&
                    (Excel.Sheets[i1].Name != (string)StringDecoder.DecodeText78Len2()) &&
                    (Excel.Sheets[i1].Name != (string)StringDecoder.DecodeText476Len2()) &&
                    (Excel.Sheets[i1].Name != (string)StringDecoder.DecodeText2184Len2()))
                {
                    sheet = Excel.Sheets[i1];
                    // Each exported sheet is reloaded from FilePath before it is read, so the
                    // exported values come from that file.
                    sheet.Load(FilePath, false);
                    string SheetName = sheet.Name;

                    string ankenName = null;
                    string data = null;
                    int columnCounter = 0;
                    int rowCounter = 0;
                    string test;
                    do
                    {
                        test = (string)StringDecoder.DecodeText808Len2();
                        columnCounter += 1;
                        // The separator is suppressed only while ankenName is still null, i.e.
                        // before the first header cell. For header cells "A","B","C" the joined
                        // line is "A", the separator, "B", the separator, "C".
                        if (ankenName == null)
                        {
                            test = null;
                        }
                        ankenName = ankenName + test + sheet[1, columnCounter].Value;
                    } while (sheet[1, 1 + columnCounter].Value != null);

                    // The loop exits with columnCounter equal to the number of header cells, e.g.
                    // 3 for columns 1–3. Decrementing to 2 lets j1 run from 0 to 2, which reads
                    // columns 1–3 of each data row.
                    columnCounter -= 1;

                    string commaStr;
                    do
                    {
                        data = null;
                        commaStr = (string)StringDecoder.DecodeText808Len2();
                        for (int j1 = 0; j1 <= columnCounter; j1++)
                        {
                            // Every value, including the last, is followed by the separator, so
                            // each record line ends with one.
                            data = data + sheet[2 + rowCounter, 1 + j1].Value + commaStr;
                        }
                        rowCounter += 1;
                        tagDict.Add(SheetName + rowCounter, data);
                        // Sheet row 2 is always read even if it is empty, so a sheet contributes
                        // at least one record. Reading continues while column 1 of the next row
                        // has a value.
                        data = sheet[2 + rowCounter, 1].Value != null ? sheet[2 + rowCounter, 1].Value.ToString() : null;
                    } while (data != null);

                    int rowSize = rowCounter;

                    // Each block is the prefixed sheet name, the record count, the prefixed joined
                    // header, the records and a blank line.
                    sw.WriteLine((string)StringDecoder.DecodeText564Len4() + SheetName);
                    sw.WriteLine(rowSize);
                    sw.WriteLine((string)StringDecoder.DecodeText564Len4() + ankenName);
                    for (int i = 1; i <= rowSize; i++)
                    {
                        string comment = tagDict[SheetName + i];
                        sw.WriteLine(comment);
                    }
                    sw.WriteLine("");
                }
            }
            sw.Close();
        }

        /// <summary>
        /// シート取得(名前で)
        /// </summary>
        /// <param name="excel"></param>
        /// <param name="sheetName"></param>
        /// <returns></returns>
        private static XLSheet FindSheetByName(C1.C1Excel.C1XLBook excel, string sheetName)
        {
            XLSheet target = null;

            // The first sheet whose name matches exactly is returned after being loaded from
            // FilePath. If no sheet matches, the result is null.
            foreach (XLSheet sheet in excel.Sheets)
            {
                if (sheet.Name == sheetName)
                {
                    target = sheet;
                    target.Load(FilePath, false);
                    break;
                }
            }

            return target;
        }
        #endregion
        #region 共通関数
        /// <summary>
        /// Excel列名生成
        /// </summary>
        /// <param name="row"></param>
        /// <returns></returns>
        private static string ColumnLetters(int row)
        {
            string name = ""; //名前格納用の変数
            int charCode;

            do
            {
                // Converts a zero-based index into spreadsheet column letters in bijective base
                // 26. For 27: 27 % 26 = 1 gives "B", then 27 / 26 − 1 = 0 gives "A" and −1 ends
                // the loop, so the result is "AB". For 0 the result is "A", and for 25 it is "Z".
                name = (char)(row % 26 + 0x41) + name;
                charCode = (row / 26) - 1;
                row = charCode;
            } while (charCode != -1);

            return name;
        }
        #endregion

        /// <summary>
        /// 指定桁数での切り捨て
        /// </summary>
        /// <param name="number"></param>
        /// <param name="degits"></param>
        /// <returns></returns>
        public static double RoundToDecimals(double number, int degits)
        {
            // The value is truncated to the given number of decimals using Math.Floor, so negative
            // values move downward. 1.239 with 2 digits goes 123.9 → 123 → 1.23, while −1.231 goes
            // −123.1 → −124 → −1.24. The result is subject to binary floating-point rounding.
            number *= Math.Pow(10, degits);
            number = Math.Floor(number);
            number *= Math.Pow(10, -degits);

            return number;
        }
    }
}
