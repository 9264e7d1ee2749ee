/*
 * Two layouts of the same grid sheet are built from comma-separated strings held in dictionaries:
 * a standard one with 28 fixed columns and an extended one with 30. Each fills a three-row header
 * (a five-cell group title, item names reordered by a fixed index map, then one four-column block
 * per graph entry), then writes one data row per record from row 4 down. A second pass over the
 * graph blocks writes captions and, for each same-label entry, puts a matched organization into
 * that row's block or marks the block with HeaderStyle. Both report progress through
 * ProgressForm.StepProgress on the shared ProgressBar, from 0 up to 90 in the same-label pass and
 * then 100 at the end.
 */
using C1.C1Excel;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace App
{
    internal partial class ExcelConverter
    {
        /// <summary>
        /// 変換方式1
        /// </summary>
        private static void FillStandardSheet(XLSheet sheet, string[] groupName, string[] headerNames, Dictionary<string, string> graphValueDict, Dictionary<string, string> graphLabelDict, Dictionary<string, string> sameLabelDict, Dictionary<string, string> graphDict, int graphNum, Dictionary<string, string> graphTitleDict)
        {
            // count holds the last whole percentage sent to the progress bar, so a step is
            // reported only when the integer part of per changes.
            int count = 0;
            double per = 0;
            // Progress is reset to 0 even when groupName is null; in that case nothing else is
            // written and the method jumps straight to 100.
            ProgressForm.StepProgress(ref ProgressBar, 0);
            // The whole layout depends on groupName: without it the sheet stays empty. When it is
            // present, groupName needs at least 5 elements and headerNames at least 23, or an
            // index is out of range.
            if (groupName != null)
            {
                //シートタイトル
                sheet[1, 1].Value = groupName[0];
                sheet[1, 2].Value = groupName[1];
                sheet[1, 3].Value = groupName[2];
                sheet[1, 4].Value = groupName[3];
                sheet[1, 5].Value = groupName[4];

                //必須項目名
                sheet[1, 6].Value = headerNames[8];
                sheet[1, 7].Value = headerNames[13];
                sheet[1, 8].Value = headerNames[14];
                sheet[1, 9].Value = headerNames[12];
                sheet[1, 10].Value = headerNames[21];
                sheet[1, 11].Value = headerNames[16];
                sheet[1, 12].Value = headerNames[15];
                sheet[1, 13].Value = headerNames[3];
                sheet[1, 14].Value = headerNames[4];
                sheet[1, 15].Value = headerNames[0];
                sheet[1, 16].Value = headerNames[22];
                sheet[1, 17].Value = headerNames[17];
                sheet[1, 18].Value = headerNames[5];
                sheet[1, 19].Value = headerNames[1];
                sheet[1, 20].Value = headerNames[18];
                sheet[1, 21].Value = headerNames[2];
                sheet[1, 22].Value = headerNames[20];
                sheet[1, 23].Value = headerNames[9];
                sheet[1, 24].Value = headerNames[7];
                sheet[1, 25].Value = headerNames[6];
                sheet[1, 26].Value = headerNames[19];
                sheet[1, 27].Value = headerNames[10];
                sheet[1, 28].Value = headerNames[11];

                // Keys and values are copied into lists so that block j in the header and block j
                // in the same-label pass refer to the same dictionary entry, found by position.
                List<string> graphKeys = new List<string>(graphDict.Keys);
                List<string> graphInfoList = new List<string>(graphDict.Values);

                // With no graph entries, no graph columns are created and the sheet ends at column
                // 28.
                if (graphDict.Count != 0)
                {
                    int offset = 0;
                    for (int i = 0; i < graphDict.Count; i++)
                    {
                        // Each graph entry gets a block of four columns starting at 29 + 4*i: i =
                        // 0 uses 29 to 32, and i = 1 uses 33 to 36. Row 1 holds a numbered title
                        // (i + 1), and row 2 holds four fixed sub-headings.
                        sheet[1, 29 + offset].Value = StringDecoder.DecodeText838Len16() + (i + 1);
                        sheet[2, 29 + offset].Value = StringDecoder.DecodeText722Len18();
                        sheet[2, 30 + offset].Value = StringDecoder.DecodeText594Len12();
                        sheet[2, 31 + offset].Value = StringDecoder.DecodeText556Len8();
                        sheet[2, 32 + offset].Value = StringDecoder.DecodeText508Len2();
                        
                        //シートタイトルの色設定
                        for (int j = 29; j <= 32; j++)
                        {
                            sheet[2, j + offset].Style = headerStyle;
                        }

                        // シートタイトルのセル結合・色設定
                        var cellRange = new XLCellRange(1, 1, 29 + offset, 32 + offset);
                        // The row-1 title cell is merged across the block's four columns, so only
                        // the value written at the block's first column is shown.
                        sheet.MergedCells.Add(cellRange);
                        // The row-1 styling here starts one column to the left of the merged
                        // range, at 28 + offset.
                        sheet[1, 28 + offset].Style = headerStyle;
                        sheet[1, 29 + offset].Style = headerStyle;
                        sheet[1, 30 + offset].Style = headerStyle;
                        sheet[1, 31 + offset].Style = headerStyle;

                        // The offset moves by 4 per entry, matching the 4-column block width used
                        // with i * 4 elsewhere.
                        offset = offset + 4;
                    }

                    //グラフ情報
                    for (int i = 0; i < graphInfoList.Count; i++)
                    {
                        // Each graph value string must split into at least four comma-separated
                        // fields. Those fields fill row 3 of the matching block in order.
                        string[] graphSet = graphInfoList[i].Split(',');

                        //グラフ情報
                        sheet[3, 29 + i * 4].Value = graphSet[0];
                        // Block i again starts at 29 + i * 4, the same position the offset loop
                        // above reached, because both loops walk graphDict in the same order.
                        sheet[3, 30 + i * 4].Value = graphSet[1];
                        sheet[3, 31 + i * 4].Value = graphSet[2];
                        sheet[3, 32 + i * 4].Value = graphSet[3];

                        // Row 3 of the graph blocks uses HeaderStyle, a separate identifier from
                        // the headerStyle used for rows 1 and 2.
                        sheet[3, 29 + i * 4].Style = HeaderStyle;
                        sheet[3, 30 + i * 4].Style = HeaderStyle;
                        sheet[3, 31 + i * 4].Style = HeaderStyle;
                        sheet[3, 32 + i * 4].Style = HeaderStyle;
                    }
                }

                // Data records start at row 4, directly below the three header rows.
                int provideRecord = 4;

                // Records are looked up by a fixed key prefix plus the index 0 to Count-1. Both
                // dictionaries therefore need every such key, or the indexer throws
                // KeyNotFoundException. graphLabelDict must hold a key for each index in
                // graphValueDict.
                for (int i = 0; i < graphValueDict.Count; i++)
                {
                    //値
                    string graphValueTmp = graphValueDict[StringDecoder.DecodeText2110Len8() + i];
                    //ラベル
                    string graphLabelTmp = graphLabelDict[StringDecoder.DecodeText2032Len12() + i];

                    // The value string needs at least 5 fields, and the label string needs at
                    // least 23, to satisfy the fixed indexes below.
                    string[] graphValues = graphValueTmp.Split(',');
                    string[] graphLabels = graphLabelTmp.Split(',');

                    // Every field is converted with changeToHalfSpace before use. The cell writes
                    // below pass each field through it again.
                    for (int j = 0; j < graphValues.Count(); j++)
                    {
                        graphValues[j] = changeToHalfSpace(graphValues[j]);
                    }

                    for (int j = 0; j < graphLabels.Count(); j++)
                    {
                        graphLabels[j] = changeToHalfSpace(graphLabels[j]);
                    }

                    // Columns 1 to 5 take the first five value fields in order. They line up with
                    // the five groupName title cells in row 1.
                    sheet[provideRecord + i, 1].Value = changeToHalfSpace(graphValues[0]);
                    sheet[provideRecord + i, 2].Value = changeToHalfSpace(graphValues[1]);
                    sheet[provideRecord + i, 3].Value = changeToHalfSpace(graphValues[2]);
                    sheet[provideRecord + i, 4].Value = changeToHalfSpace(graphValues[3]);
                    sheet[provideRecord + i, 5].Value = changeToHalfSpace(graphValues[4]);
                    // Columns 6 to 28 use the same label index order as the headerNames map in row
                    // 1. For example, column 7 takes index 13 in both.
                    sheet[provideRecord + i, 6].Value = changeToHalfSpace(graphLabels[8]);
                    sheet[provideRecord + i, 7].Value = changeToHalfSpace(graphLabels[13]);
                    sheet[provideRecord + i, 8].Value = changeToHalfSpace(graphLabels[14]);
                    sheet[provideRecord + i, 9].Value = changeToHalfSpace(graphLabels[12]);
                    sheet[provideRecord + i, 10].Value = changeToHalfSpace(graphLabels[21]);
                    sheet[provideRecord + i, 11].Value = changeToHalfSpace(graphLabels[16]);
                    sheet[provideRecord + i, 12].Value = changeToHalfSpace(graphLabels[15]);
                    sheet[provideRecord + i, 13].Value = changeToHalfSpace(graphLabels[3]);
                    sheet[provideRecord + i, 14].Value = changeToHalfSpace(graphLabels[4]);
                    sheet[provideRecord + i, 15].Value = changeToHalfSpace(graphLabels[0]);
                    sheet[provideRecord + i, 16].Value = changeToHalfSpace(graphLabels[22]);
                    sheet[provideRecord + i, 17].Value = changeToHalfSpace(graphLabels[17]);
                    sheet[provideRecord + i, 18].Value = changeToHalfSpace(graphLabels[5]);
                    sheet[provideRecord + i, 19].Value = changeToHalfSpace(graphLabels[1]);
                    sheet[provideRecord + i, 20].Value = changeToHalfSpace(graphLabels[18]);
                    sheet[provideRecord + i, 21].Value = changeToHalfSpace(graphLabels[2]);
                    sheet[provideRecord + i, 22].Value = changeToHalfSpace(graphLabels[20]);
                    sheet[provideRecord + i, 23].Value = changeToHalfSpace(graphLabels[9]);
                    sheet[provideRecord + i, 24].Value = changeToHalfSpace(graphLabels[7]);
                    sheet[provideRecord + i, 25].Value = changeToHalfSpace(graphLabels[6]);
                    sheet[provideRecord + i, 26].Value = changeToHalfSpace(graphLabels[19]);
                    sheet[provideRecord + i, 27].Value = changeToHalfSpace(graphLabels[10]);
                    sheet[provideRecord + i, 28].Value = changeToHalfSpace(graphLabels[11]);

                    // All 28 columns are first given NormalStyle. The lines below then override
                    // the styles of a few columns, so this order must stay.
                    for (int j = 1; j <= 28; j++)
                    {
                        sheet[provideRecord + i, j].Style = NormalStyle;
                    }
                    // The first two columns of each record are shown with labelStyle, overriding
                    // the NormalStyle just set.
                    sheet[provideRecord + i, 1].Style = labelStyle;
                    sheet[provideRecord + i, 2].Style = labelStyle;

                    // Column 7 of every record is highlighted with HeaderStyle in this layout
                    // only.
                    sheet[provideRecord + i, 7].Style = HeaderStyle;
                }

                // This pass runs after the data rows so that the same-label results can overwrite
                // the row-4-and-below cells of the graph blocks.
                if (graphDict.Count != 0)
                {
                    int offset = 0;
                    for (int i = 0; i < graphKeys.Count; i++)
                    {
                        // Graph entries with no title in graphTitleDict keep the numbered title
                        // written earlier. The offset still advances, so later blocks stay in
                        // place.
                        if (graphTitleDict.ContainsKey(graphKeys[i]))
                        {
                            string caption = graphTitleDict[graphKeys[i]];
                            string sysmMsg;
                            // The caption replaces the plain numbered title and is wrapped by two
                            // fixed decoded strings around the title text.
                            sysmMsg = StringDecoder.DecodeText838Len16() + (i + 1) + StringDecoder.DecodeText2230Len2() + caption + StringDecoder.DecodeText344Len2();
                            // The column works out to 29 + 4*i because offset grows by 3 per step
                            // while i grows by 1. For example, i = 1 gives offset 3 and column 33,
                            // which is the start of the second block.
                            sheet[1, 29 + (i + offset)].Value = sysmMsg;
                        }
                        offset = offset + 3;
                    }

                    // Same-label entries are looked up by a fixed key prefix plus an index from 0
                    // to Count-1, and entry i fills sheet row 4 + i. These rows overlap the record
                    // rows written above.
                    for (int i = 0; i < sameLabelDict.Count; i++)
                    {
                        string[] sameLabelSet = sameLabelDict[StringDecoder.DecodeText1786Len14() + i].Split(',');

                        // Field 0 is the number of five-field groups that follow. int.Parse throws
                        // if it is not an integer, and a count larger than the fields present
                        // causes an out-of-range index.
                        int sameCountTmp = int.Parse(sameLabelSet[0]);

                        for (int j = 0; j < graphKeys.Count; j++)
                        {
                            // For row 4 + i, each graph block's four columns are merged into one
                            // cell and given sectionStyle before the search.
                            var cellRange2 = new XLCellRange(4 + i, 4 + i, 29 + j * 4, 32 + j * 4);
                            sheet.MergedCells.Add(cellRange2);

                            sheet[4 + i, 29 + j * 4].Style = sectionStyle;
                            sheet[4 + i, 30 + j * 4].Style = sectionStyle;
                            sheet[4 + i, 31 + j * 4].Style = sectionStyle;
                            sheet[4 + i, 32 + j * 4].Style = sectionStyle;

                            for (int k = 0; k < sameCountTmp; k++)
                            {
                                // Group k occupies fields 1 + 5k to 5 + 5k. The date is at offset
                                // 1, the time at offset 2, and the organization at offset 5, so
                                // group 1 reads fields 6, 7 and 10. Fields 3 and 4 of each group
                                // are not read.
                                string productionPeriodDate = sameLabelSet[1 + k * 5];
                                string productionPeriodTime = sameLabelSet[2 + k * 5];
                                string provisionOrganization = sameLabelSet[5 + k * 5];

                                // A graph key matches when it equals the date string joined
                                // directly to the time string. Only the first matching group is
                                // used, because of the break.
                                if (graphKeys[j] == productionPeriodDate + productionPeriodTime)
                                {
                                    sheet[4 + i, 29 + j * 4].Value = changeToHalfSpace(provisionOrganization);
                                    break;
                                }
                            }

                            // When no group matched, the block's cell value stays null and the
                            // four cells switch from sectionStyle to HeaderStyle. A cell that
                            // already held a value from an earlier pass would not be switched.
                            if (sheet[4 + i, 29 + j * 4].Value == null)
                            {
                                sheet[4 + i, 29 + j * 4].Style = HeaderStyle;
                                sheet[4 + i, 30 + j * 4].Style = HeaderStyle;
                                sheet[4 + i, 31 + j * 4].Style = HeaderStyle;
                                sheet[4 + i, 32 + j * 4].Style = HeaderStyle;
                            }
                        }
                        // Progress covers 0 to 90 across the same-label entries. With 3 entries,
                        // per becomes 30, 60 and 90. With 200 entries, several steps share an
                        // integer value, so StepProgress is called only when it changes.
                        per = (90D / sameLabelDict.Count) * (i + 1);
                        if (count != (int)per)
                        {
                            count = (int)per;
                            ProgressForm.StepProgress(ref ProgressBar, (int)per);
                        }
                        
                    }
                }

                //図表番号のセルの結合, シートタイトルのセル結合・色設定
                for (int i = 1; i <= 28; i++)
                {
                    // Rows 1 to 3 are merged for each fixed column 1 to 28, so their item name in
                    // row 1 spans the whole header height. The graph block columns are excluded
                    // because their rows 2 and 3 hold separate text.
                    var cellRange = new XLCellRange(1, 3, i, i); ;
                    sheet.MergedCells.Add(cellRange);
                    sheet[1, i].Style = headerStyle;
                    sheet[2, i].Style = headerStyle;
                    sheet[3, i].Style = headerStyle;
                }
                // Column 1 gets its header style again here, after the merge loop.
                sheet[1, 1].Style = headerStyle;
                sheet[2, 1].Style = headerStyle;
                sheet[3, 1].Style = headerStyle;
            }

            // The final step reports 100 whether or not groupName was present.
            ProgressForm.StepProgress(ref ProgressBar, 100);
            // Only the standard layout clears the sheet's Locked flag here.
            sheet.Locked = false;
        }

        /// <summary>
        /// 変換方式2
        /// </summary>
        private static void FillExtendedSheet(XLSheet sheet, string[] groupName, string[] headerNames, Dictionary<string, string> graphValueDict, Dictionary<string, string> graphLabelDict, Dictionary<string, string> sameLabelDict, Dictionary<string, string> graphDict, int graphNum, Dictionary<string, string> graphTitleDict)
        {
            // The same progress bookkeeping as the standard layout, with count holding the last
            // whole percentage reported.
            int count = 0;
            double per = 0;
            ProgressForm.StepProgress(ref ProgressBar, 0);
            // Without groupName nothing is written. Otherwise groupName needs 5 elements and
            // headerNames needs at least 25.
            if (groupName != null)
            {
                //シートタイトル
                sheet[1, 1].Value = groupName[0];
                sheet[1, 2].Value = groupName[1];
                sheet[1, 3].Value = groupName[2];
                sheet[1, 4].Value = groupName[3];
                sheet[1, 5].Value = groupName[4];

                //必須項目名
                sheet[1, 6].Value = headerNames[17];
                // Columns 6 to 30 take headerNames in this layout's own index order (17, 18, 24,
                // 19, ...). The data rows use the same order on graphLabels.
                sheet[1, 7].Value = headerNames[18];
                sheet[1, 8].Value = headerNames[24];
                sheet[1, 9].Value = headerNames[19];
                sheet[1, 10].Value = headerNames[1];
                sheet[1, 11].Value = headerNames[2];
                sheet[1, 12].Value = headerNames[0];
                sheet[1, 13].Value = headerNames[21];
                sheet[1, 14].Value = headerNames[22];
                sheet[1, 15].Value = headerNames[20];
                sheet[1, 16].Value = headerNames[8];
                sheet[1, 17].Value = headerNames[3];
                sheet[1, 18].Value = headerNames[9];
                sheet[1, 19].Value = headerNames[4];
                sheet[1, 20].Value = headerNames[10];
                sheet[1, 21].Value = headerNames[5];
                sheet[1, 22].Value = headerNames[11];
                sheet[1, 23].Value = headerNames[6];
                sheet[1, 24].Value = headerNames[12];
                sheet[1, 25].Value = headerNames[7];
                sheet[1, 26].Value = headerNames[23];
                sheet[1, 27].Value = headerNames[13];
                sheet[1, 28].Value = headerNames[14];
                sheet[1, 29].Value = headerNames[15];
                sheet[1, 30].Value = headerNames[16];

                // Keys and values are copied into lists, as in the standard layout, so that block
                // positions match dictionary order in both passes.
                List<string> graphKeys = new List<string>(graphDict.Keys);
                List<string> graphInfoList = new List<string>(graphDict.Values);

                if (graphDict.Count != 0)
                {
                    int offset = 0;
                    for (int i = 0; i < graphDict.Count; i++)
                    {
                        // Graph blocks start at column 31 here, because the fixed columns end at
                        // 30. Block i covers columns 31 + 4i to 34 + 4i.
                        sheet[1, 31 + offset].Value = StringDecoder.DecodeText838Len16() + (i + 1);
                        sheet[2, 31 + offset].Value = StringDecoder.DecodeText722Len18();
                        sheet[2, 32 + offset].Value = StringDecoder.DecodeText594Len12();
                        sheet[2, 33 + offset].Value = StringDecoder.DecodeText556Len8();
                        sheet[2, 34 + offset].Value = StringDecoder.DecodeText508Len2();
                        
                        //シートタイトルの色設定
                        for (int j = 31; j <= 34; j++)
                        {
                            sheet[2, j + offset].Style = headerStyle;
                        }

                        // シートタイトルのセル結合・色設定
                        var cellRange = new XLCellRange(1, 1, 31 + offset, 34 + offset);
                        // The row-1 title is merged over the block's four columns. Its styling
                        // covers exactly those columns in this layout.
                        sheet.MergedCells.Add(cellRange);
                        sheet[1, 31 + offset].Style = headerStyle;
                        sheet[1, 32 + offset].Style = headerStyle;
                        sheet[1, 33 + offset].Style = headerStyle;
                        sheet[1, 34 + offset].Style = headerStyle;

                        // The offset moves by 4 per entry, matching the block width.
                        offset = offset + 4;
                    }

                    //グラフ情報
                    for (int i = 0; i < graphInfoList.Count; i++)
                    {
                        // Each graph value must split into at least four fields, which fill row 3
                        // of block i.
                        string[] graphSet = graphInfoList[i].Split(',');

                        //グラフ情報
                        sheet[3, 31 + i * 4].Value = graphSet[0];
                        sheet[3, 32 + i * 4].Value = graphSet[1];
                        sheet[3, 33 + i * 4].Value = graphSet[2];
                        sheet[3, 34 + i * 4].Value = graphSet[3];

                        sheet[3, 31 + i * 4].Style = HeaderStyle;
                        sheet[3, 32 + i * 4].Style = HeaderStyle;
                        sheet[3, 33 + i * 4].Style = HeaderStyle;
                        sheet[3, 34 + i * 4].Style = HeaderStyle;
                    }
                }

                // Data records start at row 4, below the three header rows.
                int provideRecord = 4;

                // Both dictionaries need every key from the fixed prefix plus 0 up to Count-1, or
                // the lookup throws KeyNotFoundException.
                for (int i = 0; i < graphValueDict.Count; i++)
                {
                    //値
                    string graphValueTmp = graphValueDict[StringDecoder.DecodeText2110Len8() + i];
                    //ラベル
                    string graphLabelTmp = graphLabelDict[StringDecoder.DecodeText2032Len12() + i];

                    // In this layout the label string needs at least 25 fields, so that index 24
                    // exists.
                    string[] graphValues = graphValueTmp.Split(',');
                    string[] graphLabels = graphLabelTmp.Split(',');

                    for (int j = 0; j < graphValues.Count(); j++)
                    {
                        graphValues[j] = changeToHalfSpace(graphValues[j]);
                    }

                    for (int j = 0; j < graphLabels.Count(); j++)
                    {
                        graphLabels[j] = changeToHalfSpace(graphLabels[j]);
                    }

                    sheet[provideRecord + i, 1].Value = changeToHalfSpace(graphValues[0]);
                    sheet[provideRecord + i, 2].Value = changeToHalfSpace(graphValues[1]);
                    sheet[provideRecord + i, 3].Value = changeToHalfSpace(graphValues[2]);
                    sheet[provideRecord + i, 4].Value = changeToHalfSpace(graphValues[3]);
                    sheet[provideRecord + i, 5].Value = changeToHalfSpace(graphValues[4]);
                    // The label index order for columns 6 to 30 mirrors the headerNames map above.
                    // For example, column 8 takes index 24 in both.
                    sheet[provideRecord + i, 6].Value = changeToHalfSpace(graphLabels[17]);
                    sheet[provideRecord + i, 7].Value = changeToHalfSpace(graphLabels[18]);
                    sheet[provideRecord + i, 8].Value = changeToHalfSpace(graphLabels[24]);
                    sheet[provideRecord + i, 9].Value = changeToHalfSpace(graphLabels[19]);
                    sheet[provideRecord + i, 10].Value = changeToHalfSpace(graphLabels[1]);
                    sheet[provideRecord + i, 11].Value = changeToHalfSpace(graphLabels[2]);
                    sheet[provideRecord + i, 12].Value = changeToHalfSpace(graphLabels[0]);
                    sheet[provideRecord + i, 13].Value = changeToHalfSpace(graphLabels[21]);
                    sheet[provideRecord + i, 14].Value = changeToHalfSpace(graphLabels[22]);
                    sheet[provideRecord + i, 15].Value = changeToHalfSpace(graphLabels[20]);
                    sheet[provideRecord + i, 16].Value = changeToHalfSpace(graphLabels[8]);
                    sheet[provideRecord + i, 17].Value = changeToHalfSpace(graphLabels[3]);
                    sheet[provideRecord + i, 18].Value = changeToHalfSpace(graphLabels[9]);
                    sheet[provideRecord + i, 19].Value = changeToHalfSpace(graphLabels[4]);
                    sheet[provideRecord + i, 20].Value = changeToHalfSpace(graphLabels[10]);
                    sheet[provideRecord + i, 21].Value = changeToHalfSpace(graphLabels[5]);
                    sheet[provideRecord + i, 22].Value = changeToHalfSpace(graphLabels[11]);
                    sheet[provideRecord + i, 23].Value = changeToHalfSpace(graphLabels[6]);
                    sheet[provideRecord + i, 24].Value = changeToHalfSpace(graphLabels[12]);
                    sheet[provideRecord + i, 25].Value = changeToHalfSpace(graphLabels[7]);
                    sheet[provideRecord + i, 26].Value = changeToHalfSpace(graphLabels[23]);
                    sheet[provideRecord + i, 27].Value = changeToHalfSpace(graphLabels[13]);
                    sheet[provideRecord + i, 28].Value = changeToHalfSpace(graphLabels[14]);
                    sheet[provideRecord + i, 29].Value = changeToHalfSpace(graphLabels[15]);
                    sheet[provideRecord + i, 30].Value = changeToHalfSpace(graphLabels[16]);

                    // All 30 columns get NormalStyle first. Only the first two are then
                    // overridden. Unlike the standard layout, no column gets HeaderStyle here.
                    for (int j = 1; j <= 30; j++)
                    {
                        sheet[provideRecord + i, j].Style = NormalStyle;
                    }

                    // The first two columns of each record are shown with labelStyle.
                    sheet[provideRecord + i, 1].Style = labelStyle;
                    sheet[provideRecord + i, 2].Style = labelStyle;
                }

                // This caption and same-label pass follows the standard layout's logic, shifted to
                // start at column 31.
                if (graphDict.Count != 0)
                {
                    int offset = 0;
                    for (int i = 0; i < graphKeys.Count; i++)
                    {
                        if (graphTitleDict.ContainsKey(graphKeys[i]))
                        {
                            string caption = graphTitleDict[graphKeys[i]];
                            string sysmMsg;
                            sysmMsg = StringDecoder.DecodeText838Len16() + (i + 1) + StringDecoder.DecodeText2230Len2() + caption + StringDecoder.DecodeText344Len2();
                            // The column works out to 31 + 4*i, for example 35 for the second
                            // graph entry (i = 1, offset 3).
                            sheet[1, 31 + (i + offset)].Value = sysmMsg;
                        }
                        offset = offset + 3;
                    }

                    // Same-label entry i maps to sheet row 4 + i and is looked up by prefix plus
                    // index, so every index up to Count-1 must exist.
                    for (int i = 0; i < sameLabelDict.Count; i++)
                    {
                        string[] sameLabelSet = sameLabelDict[StringDecoder.DecodeText1786Len14() + i].Split(',');

                        // The leading count field must parse as an integer. It sets how many
                        // five-field groups are scanned.
                        int sameCountTmp = int.Parse(sameLabelSet[0]);

                        for (int j = 0; j < graphKeys.Count; j++)
                        {
                            
                            // Each block in row 4 + i is merged across its four columns and styled
                            // with sectionStyle before matching.
                            var cellRange2 = new XLCellRange(4 + i, 4 + i, 31 + j * 4, 34 + j * 4);
                            sheet.MergedCells.Add(cellRange2);

                            sheet[4 + i, 31 + j * 4].Style = sectionStyle;
                            sheet[4 + i, 32 + j * 4].Style = sectionStyle;
                            sheet[4 + i, 33 + j * 4].Style = sectionStyle;
                            sheet[4 + i, 34 + j * 4].Style = sectionStyle;

                            // Group k reads the date at 1 + 5k, the time at 2 + 5k and the
                            // organization at 5 + 5k.
                            for (int k = 0; k < sameCountTmp; k++)
                            {
                                string productionPeriodDate = sameLabelSet[1 + k * 5];
                                string productionPeriodTime = sameLabelSet[2 + k * 5];
                                string provisionOrganization = sameLabelSet[5 + k * 5];

                                // The match compares the graph key with the date and time joined
                                // together. The first match writes the organization and stops the
                                // search.
                                if (graphKeys[j] == productionPeriodDate + productionPeriodTime)
                                {
                                    sheet[4 + i, 31 + j * 4].Value = changeToHalfSpace(provisionOrganization);
                                    break;
                                }
                            }

                            // Blocks left without a value after the search are restyled with
                            // HeaderStyle across all four columns.
                            if (sheet[4 + i, 31 + j * 4].Value == null)
                            {
                                sheet[4 + i, 31 + j * 4].Style = HeaderStyle;
                                sheet[4 + i, 32 + j * 4].Style = HeaderStyle;
                                sheet[4 + i, 33 + j * 4].Style = HeaderStyle;
                                sheet[4 + i, 34 + j * 4].Style = HeaderStyle;
                            }
                        }

                        // Progress rises in proportion to the entries processed, up to 90, and is
                        // reported only when its integer part changes.
                        per = (90D / sameLabelDict.Count) * (i + 1);
                        if (count != (int)per)
                        {
                            count = (int)per;
                            ProgressForm.StepProgress(ref ProgressBar, (int)per);
                        }
                    }
                }

                //図表番号のセルの結合, シートタイトルのセル結合・色設定
                for (int i = 1; i <= 30; i++)
                {
                    // Rows 1 to 3 are merged for each of the 30 fixed columns, and then header
                    // styles are applied to them.
                    var cellRange = new XLCellRange(1, 3, i, i); ;
                    sheet.MergedCells.Add(cellRange);
                    sheet[1, i].Style = headerStyle;
                    sheet[2, i].Style = headerStyle;
                    sheet[3, i].Style = headerStyle;
                }
                sheet[1, 1].Style = headerStyle;
                sheet[2, 1].Style = headerStyle;
                sheet[3, 1].Style = headerStyle;
            }

            // The final step reports 100. This layout does not change the sheet's Locked flag.
            ProgressForm.StepProgress(ref ProgressBar, 100);
        }
    }
}
