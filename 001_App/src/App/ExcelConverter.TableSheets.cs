/*
 * Lays out a spreadsheet in two variants that share one shape: three merged header rows, then one
 * data row per table entry from row 4, then a block of four-column note groups and a block of
 * two-column additional pairs to the right of the fixed columns. FillExtendedSheet uses 34 fixed
 * columns and FillCompactSheet uses 19. Each method parses comma-separated strings from the
 * dictionaries and looks entries up by a decoded prefix plus a zero-based index, so those keys
 * must run from 0 to Count-1. Progress goes through ProgressForm.StepProgress: 0 at the start,
 * then up to 80 while waiver rows are filled, up to 95 while additional rows are filled, and 100
 * at the end, even when mainHeader is null and nothing is written.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using C1.C1Excel;

namespace App {
	internal partial class ExcelConverter {
		/// <summary>
		/// Writes the 34-column layout. mainHeader needs at least 5 entries and detailHeader at
		/// least 29 (index 28 is read). The note groups start at column 35, and the additional
		/// pairs start 4 columns per note after that.
		/// </summary>
		private static void FillExtendedSheet(XLSheet sheet, string[] mainHeader, string[] detailHeader, Dictionary<string, string> Tables_dict, Dictionary<string, string> tableVals_dict, Dictionary<string, string> waiveVal, Dictionary<string, string> notes_dict, Dictionary<string, string> dynamickeys, Dictionary<string, string> additional_dict, int downTable, Dictionary<string, string> waiveMaster) {
			int step = 0;
			double process = 0.0;
			ProgressForm.StepProgress(ref ProgressBar, 0);
			// With a null mainHeader no cell is touched, and only the final progress step to 100
			// runs.
			if (mainHeader != null) {

				sheet[1, 1].Value = mainHeader[0];
				sheet[1, 2].Value = mainHeader[1];
				sheet[1, 3].Value = mainHeader[2];
				sheet[1, 4].Value = mainHeader[3];
				sheet[1, 5].Value = mainHeader[4];

				// Columns 6 to 34 take detailHeader entries in a fixed, non-sequential order. The
				// data rows read fixValList in the same order, so the two mappings must be changed
				// together or values land under the wrong titles.
				sheet[1, 6].Value = detailHeader[0];
				sheet[1, 7].Value = detailHeader[17];
				sheet[1, 8].Value = detailHeader[18];
				sheet[1, 9].Value = detailHeader[19];
				sheet[1, 10].Value = detailHeader[26];
				sheet[1, 11].Value = detailHeader[2];
				sheet[1, 12].Value = detailHeader[4];
				sheet[1, 13].Value = detailHeader[3];
				sheet[1, 14].Value = detailHeader[28];
				sheet[1, 15].Value = detailHeader[20];
				sheet[1, 16].Value = detailHeader[6];
				sheet[1, 17].Value = detailHeader[23];
				sheet[1, 18].Value = detailHeader[21];
				sheet[1, 19].Value = detailHeader[24];
				sheet[1, 20].Value = detailHeader[5];
				sheet[1, 21].Value = detailHeader[27];
				sheet[1, 22].Value = detailHeader[1];
				sheet[1, 23].Value = detailHeader[25];
				sheet[1, 24].Value = detailHeader[10];
				sheet[1, 25].Value = detailHeader[7];
				sheet[1, 26].Value = detailHeader[11];
				sheet[1, 27].Value = detailHeader[8];
				sheet[1, 28].Value = detailHeader[12];
				sheet[1, 29].Value = detailHeader[9];
				sheet[1, 30].Value = detailHeader[22];
				sheet[1, 31].Value = detailHeader[13];
				sheet[1, 32].Value = detailHeader[14];
				sheet[1, 33].Value = detailHeader[15];
				sheet[1, 34].Value = detailHeader[16];

				// Both lists come from one enumeration of notes_dict, so position i in notesLst
				// names the note whose value is at position i in notesValLst.
				List<string> notesLst = new List<string>(notes_dict.Keys);
				List<string> notesValLst = new List<string>(notes_dict.Values);
				List<string> addiValLst = new List<string>(additional_dict.Values);

				if (notes_dict.Count != 0) {
					// Each note gets a four-column group because j advances by 4, so note i spans
					// columns 35+4i to 38+4i. For example, note i=2 spans 43 to 46. Row 1 holds a
					// numbered title merged across the group, and row 2 holds four subheadings.
					for (int i = 0, j = 0; i < notes_dict.Count; i++) {
						sheet[1, 35 + j].Value = string.Concat(StringDecoder.DecodeText838Len16(), i + 1);
						sheet[2, 35 + j].Value = StringDecoder.DecodeText722Len18();
						sheet[2, 36 + j].Value = StringDecoder.DecodeText594Len12();
						sheet[2, 37 + j].Value = StringDecoder.DecodeText556Len8();
						sheet[2, 38 + j].Value = StringDecoder.DecodeText508Len2();
						for (int totalCol = 35; totalCol <= 38; totalCol++) {
							sheet[2, totalCol + j].Style = headerStyle;
						}
						XLCellRange titleHeaderRange = new XLCellRange(1, 1, 35 + j, 38 + j);
						sheet.MergedCells.Add(titleHeaderRange);
						sheet[1, 35 + j].Style = headerStyle;
						sheet[1, 36 + j].Style = headerStyle;
						sheet[1, 37 + j].Style = headerStyle;
						sheet[1, 38 + j].Style = headerStyle;
						j += 4;
					}
					// Each note value must have at least four comma-separated fields, or indexing
					// throws IndexOutOfRangeException. Fields 0 to 3 fill row 3 of that note's
					// group.
					for (int i = 0; i < notesValLst.Count; i++) {
						string cellRow4 = notesValLst[i];
						string[] aAddiColVal = cellRow4.Split(',');
						sheet[3, 35 + i * 4].Value = aAddiColVal[0];
						sheet[3, 36 + i * 4].Value = aAddiColVal[1];
						sheet[3, 37 + i * 4].Value = aAddiColVal[2];
						sheet[3, 38 + i * 4].Value = aAddiColVal[3];

						sheet[3, 35 + i * 4].Style = HeaderStyle;
						sheet[3, 36 + i * 4].Style = HeaderStyle;
						sheet[3, 37 + i * 4].Style = HeaderStyle;
						sheet[3, 38 + i * 4].Style = HeaderStyle;
					}
				}

				// gAddMaxVal is the largest leading count among the additional values, and it
				// fixes how many two-column pairs are reserved for every row. It stays 0 when
				// additional_dict is empty. int.Parse throws on a non-numeric first field.
				int gAddMaxVal = 0;
				for (int i = 0; i < additional_dict.Count; i++) {
					string cellAddi = addiValLst[i];
					string[] aAddiColVal = cellAddi.Split(',');
					int colValAddi = int.Parse(aAddiColVal[0]);
					if (gAddMaxVal < colValAddi) {
						gAddMaxVal = colValAddi;
					}
				}

				for (int i = 0; i < gAddMaxVal; i++) {
					// Pair i sits after the fixed columns and all note groups. For example, with 2
					// notes, pair 0 starts at 35+8=43 and pair 1 starts at 45.
					int col = 35 + i * 2 + notesValLst.Count * 4;
					// The title in row 1 spans both columns of the pair, while each column's
					// subheading is merged down through rows 2 and 3.
					XLCellRange titleHeader2 = new XLCellRange(1, 1, col, col + 1);
					XLCellRange additionalVal3 = new XLCellRange(2, 3, col, col);
					XLCellRange additionalVal4 = new XLCellRange(2, 3, col + 1, col + 1);

					sheet.MergedCells.Add(titleHeader2);
					sheet.MergedCells.Add(additionalVal3);
					sheet.MergedCells.Add(additionalVal4);

					sheet[1, col].Value = string.Concat(StringDecoder.DecodeText316Len4(), i + 1);
					sheet[2, col].Value = StringDecoder.DecodeText2434Len6();
					sheet[2, col + 1].Value = StringDecoder.DecodeText1698Len6();
					sheet[1, col].Style = headerStyle;
					sheet[1, col + 1].Style = headerStyle;
					sheet[2, col].Style = headerStyle;
					sheet[2, col + 1].Style = headerStyle;
					sheet[3, col].Style = headerStyle;
					sheet[3, col + 1].Style = headerStyle;
				}

				// Each fixed column's title is merged over rows 1 to 3 so it spans the whole
				// header band.
				for (int firstRowStyle = 1; firstRowStyle <= 34; firstRowStyle++) {
					XLCellRange sheetRowRange = new XLCellRange(1, 3, firstRowStyle, firstRowStyle);
					sheet.MergedCells.Add(sheetRowRange);
					sheet[1, firstRowStyle].Style = sectionStyle;
				}

				// Table entry j becomes sheet row 4+j. If either dictionary lacks the prefix+j key
				// for some j below Tables_dict.Count, the indexer throws KeyNotFoundException.
				for (int j = 0; j < Tables_dict.Count; j++) {
					string keyTable = Tables_dict[StringDecoder.DecodeText2110Len8() + j];
					string valTable = tableVals_dict[StringDecoder.DecodeText2032Len12() + j];

					string[] fixColList = keyTable.Split(',');
					string[] fixValList = valTable.Split(',');

					// Every field is passed through x here, and again when it is written below.
					for (int i = 0; i < fixColList.Count(); i++) {
						fixColList[i] = x(fixColList[i]);
					}

					for (int i = 0; i < fixValList.Count(); i++) {
						fixValList[i] = x(fixValList[i]);
					}

					// fixColList needs at least 5 fields and fixValList at least 29.
					sheet[4 + j, 1].Value = x(fixColList[0]);
					sheet[4 + j, 2].Value = x(fixColList[1]);
					sheet[4 + j, 3].Value = x(fixColList[2]);
					sheet[4 + j, 4].Value = x(fixColList[3]);
					sheet[4 + j, 5].Value = x(fixColList[4]);
					sheet[4 + j, 6].Value = x(fixValList[0]);
					sheet[4 + j, 7].Value = x(fixValList[17]);
					sheet[4 + j, 8].Value = x(fixValList[18]);
					sheet[4 + j, 9].Value = x(fixValList[19]);
					sheet[4 + j, 10].Value = x(fixValList[26]);
					sheet[4 + j, 11].Value = x(fixValList[2]);
					sheet[4 + j, 12].Value = x(fixValList[4]);
					sheet[4 + j, 13].Value = x(fixValList[3]);
					sheet[4 + j, 14].Value = x(fixValList[28]);
					sheet[4 + j, 15].Value = x(fixValList[20]);
					sheet[4 + j, 16].Value = x(fixValList[6]);
					sheet[4 + j, 17].Value = x(fixValList[23]);
					sheet[4 + j, 18].Value = x(fixValList[21]);
					sheet[4 + j, 19].Value = x(fixValList[24]);
					sheet[4 + j, 20].Value = x(fixValList[5]);
					sheet[4 + j, 21].Value = x(fixValList[27]);
					sheet[4 + j, 22].Value = x(fixValList[1]);
					sheet[4 + j, 23].Value = x(fixValList[25]);
					sheet[4 + j, 24].Value = x(fixValList[10]);
					sheet[4 + j, 25].Value = x(fixValList[7]);
					sheet[4 + j, 26].Value = x(fixValList[11]);
					sheet[4 + j, 27].Value = x(fixValList[8]);
					sheet[4 + j, 28].Value = x(fixValList[12]);
					sheet[4 + j, 29].Value = x(fixValList[9]);
					sheet[4 + j, 30].Value = x(fixValList[22]);
					sheet[4 + j, 31].Value = x(fixValList[13]);
					sheet[4 + j, 32].Value = x(fixValList[14]);
					sheet[4 + j, 33].Value = x(fixValList[15]);
					sheet[4 + j, 34].Value = x(fixValList[16]);

					// The whole row gets NormalStyle first, and then columns 1 and 2 are
					// overridden with labelStyle. Reversing the order would lose the label style.
					for (int i = 1; i <= 34; i++) {
						sheet[4 + j, i].Style = NormalStyle;
					}

					sheet[4 + j, 1].Style = labelStyle;
					sheet[4 + j, 2].Style = labelStyle;
				}

				// When waiveMaster has an entry for a note key, that note's row-1 title is rebuilt
				// with the waiveMaster value inserted. Notes with no such entry keep the plain
				// numbered title.
				if (notes_dict.Count != 0) {
					for (int i = 0; i < notesLst.Count; i++) {
						if (waiveMaster.ContainsKey(notesLst[i])) {
							string retVal = waiveMaster[notesLst[i]];
							sheet[1, 35 + i * 4].Value = string.Concat(new object[] { StringDecoder.DecodeText838Len16(), i + 1, StringDecoder.DecodeText2230Len2(), retVal, StringDecoder.DecodeText344Len2() });
						}
					}

					// Waiver entry i fills sheet row 4+i, the same row as table entry i. Field 0
					// is a record count n, followed by n five-field records. Record k supplies
					// match fields 1+5k and 2+5k and a display field 5+5k. For example, with n=2,
					// record 0 uses indexes 1, 2 and 5, and record 1 uses 6, 7 and 10.
					for (int i = 0; i < waiveVal.Count; i++) {
						string cellRow9 = waiveVal[StringDecoder.DecodeText1786Len14() + i];
						string[] aLcp = cellRow9.Split(',');
						int noKeyRow = int.Parse(aLcp[0]);
						for (int j = 0; j < notesLst.Count; j++) {
							// Each note group on this row is merged into one cell across its four
							// columns and styled with sectionStyle.
							XLCellRange pRange = new XLCellRange(4 + i, 4 + i, 35 + j * 4, 38 + j * 4);
							sheet.MergedCells.Add(pRange);
							sheet[4 + i, 35 + j * 4].Style = sectionStyle;
							sheet[4 + i, 36 + j * 4].Style = sectionStyle;
							sheet[4 + i, 37 + j * 4].Style = sectionStyle;
							sheet[4 + i, 38 + j * 4].Style = sectionStyle;
							for (int k = 0; k < noKeyRow; k++) {
								string parentt = aLcp[1 + k * 5];
								string val = aLcp[2 + k * 5];
								string lawyer = aLcp[5 + k * 5];
								// A record matches when its two fields, concatenated, equal the
								// note key. The break keeps the first matching record.
								if (notesLst[j] == parentt + val) {
									sheet[4 + i, 35 + j * 4].Value = x(lawyer);
									break;
								}
							}
							// The cell is never written when no record matches, so Value stays
							// null and the four cells switch to HeaderStyle.
							if (sheet[4 + i, 35 + j * 4].Value == null) {
								sheet[4 + i, 35 + j * 4].Style = HeaderStyle;
								sheet[4 + i, 36 + j * 4].Style = HeaderStyle;
								sheet[4 + i, 37 + j * 4].Style = HeaderStyle;
								sheet[4 + i, 38 + j * 4].Style = HeaderStyle;
							}
						}
						// Progress is 80*(i+1)/Count and is sent only when its integer part
						// changes. For example, with 40 waiver entries, entry i=9 reports 20.
						process = 80.0 / waiveVal.Count;
						process = process * (i + 1);
						if (step != (int)process) {
							step = (int)process;
							ProgressForm.StepProgress(ref ProgressBar, (int)process);
						}
					}
				}


				// Additional entry i fills sheet row 4+i and is keyed by a decoded prefix plus i.
				for (int i = 0; i < additional_dict.Count; i++) {
					string cellRow7 = additional_dict[StringDecoder.DecodeText1374Len22() + i];
					string[] aMasterAdditional = cellRow7.Split(',');
					int noKeyRow2 = int.Parse(aMasterAdditional[0]);
					// The count in the keyed entry decides whether pairs are written, but the
					// pairs themselves come from the i-th value in addiValLst enumeration order.
					if (noKeyRow2 != 0) {
						string additionalRw = addiValLst[i];
						string[] aAddiMstVal = additionalRw.Split(',');
						int noOfRows = int.Parse(aAddiMstVal[0]);
						// k steps 1, 3, 5 and so on, placing each parent/child pair at columns
						// 34+4n+k and 35+4n+k. For example, with one note and k=1, the pair fills
						// columns 39 and 40, which matches header pair 0 at 35+0+4. The value
						// needs 2*noOfRows+1 fields.
						for (int k = 1; k <= noOfRows * 2; k += 2) {
							string strParentRw = aAddiMstVal[k];
							string strChildRw = aAddiMstVal[k + 1];
							sheet[4 + i, 34 + notesLst.Count * 4 + k].Value = x(strParentRw);
							sheet[4 + i, 34 + notesLst.Count * 4 + k + 1].Value = x(strChildRw);
							sheet[4 + i, 34 + notesLst.Count * 4 + k].Style = NormalStyle;
							sheet[4 + i, 34 + notesLst.Count * 4 + k + 1].Style = NormalStyle;
						}
						// The unused pairs up to gAddMaxVal get HeaderStyle so every row covers
						// the same width. For example, with noOfRows=1 and gAddMaxVal=3, l takes
						// the values 3 and 5.
						for (int l = noOfRows * 2 + 1; l <= gAddMaxVal * 2; l += 2) {
							sheet[4 + i, 34 + notesLst.Count * 4 + l].Style = HeaderStyle;
							sheet[4 + i, 34 + notesLst.Count * 4 + l + 1].Style = HeaderStyle;
						}
					}
					else {
						// A zero count writes no values, but all reserved pairs on the row are
						// still styled.
						for (int l = 1; l <= gAddMaxVal * 2; l += 2) {
							sheet[4 + i, 34 + notesLst.Count * 4 + l].Style = HeaderStyle;
							sheet[4 + i, 34 + notesLst.Count * 4 + l + 1].Style = HeaderStyle;
						}
					}

					// This phase adds 15*(i+1)/Count on top of 80, so it ends at 95.
					process = 15.0 / additional_dict.Count;
					process = process * (i + 1);
					if (step != (int)process) {
						step = (int)process;
						ProgressForm.StepProgress(ref ProgressBar, 80 + (int)process);
					}
				}

				// Rows 1 to 3 of the fixed columns end up with headerStyle, replacing the
				// sectionStyle set on row 1 earlier.
				for (int j = 1; j <= 34; j++) {
					sheet[1, j].Style = headerStyle;
					sheet[2, j].Style = headerStyle;
					sheet[3, j].Style = headerStyle;
				}
				sheet[1, 1].Style = headerStyle;
				sheet[2, 1].Style = headerStyle;
				sheet[3, 1].Style = headerStyle;
			}
			// 100 is always reported last, whatever branch ran.
			ProgressForm.StepProgress(ref ProgressBar, 100);
		}
		/// <summary>
		/// Writes the 19-column layout. mainHeader needs 5 entries and detailHeader at least 14
		/// (indexes 0 to 13). Note groups start at column 20, and the additional pairs follow at
		/// 19+4n+k.
		/// </summary>
		private static void FillCompactSheet(XLSheet sheet, string[] mainHeader, string[] detailHeader, Dictionary<string, string> Tables_dict, Dictionary<string, string> tableVals_dict, Dictionary<string, string> waiveVal, Dictionary<string, string> notes_dict, Dictionary<string, string> dynamickeys, Dictionary<string, string> additional_dict, int downTable, Dictionary<string, string> waiveMaster) {
			int step = 0;
			double process = 0.0;
			ProgressForm.StepProgress(ref ProgressBar, 0);
			if (mainHeader != null) {
				sheet[1, 1].Value = mainHeader[0];
				sheet[1, 2].Value = mainHeader[1];
				sheet[1, 3].Value = mainHeader[2];
				sheet[1, 4].Value = mainHeader[3];
				sheet[1, 5].Value = mainHeader[4];


				// The detailHeader order here must match the fixValList order in the data rows
				// below.
				sheet[1, 6].Value = detailHeader[8];
				sheet[1, 7].Value = detailHeader[9];
				sheet[1, 8].Value = detailHeader[11];
				sheet[1, 9].Value = detailHeader[0];
				sheet[1, 10].Value = detailHeader[1];
				sheet[1, 11].Value = detailHeader[12];
				sheet[1, 12].Value = detailHeader[10];
				sheet[1, 13].Value = detailHeader[13];
				sheet[1, 14].Value = detailHeader[5];
				sheet[1, 15].Value = detailHeader[2];
				sheet[1, 16].Value = detailHeader[6];
				sheet[1, 17].Value = detailHeader[3];
				sheet[1, 18].Value = detailHeader[7];
				sheet[1, 19].Value = detailHeader[4];

				List<string> notesLst = new List<string>(notes_dict.Keys);
				List<string> notesValLst = new List<string>(notes_dict.Values);
				List<string> addiValLst = new List<string>(additional_dict.Values);

				if (notes_dict.Count != 0) {
					// Note i spans columns 20+4i to 23+4i. For example, note i=1 spans 24 to 27.
					for (int i = 0, j = 0; i < notes_dict.Count; i++) {
						sheet[1, 20 + j].Value = string.Concat(StringDecoder.DecodeText838Len16(), i + 1);
						sheet[2, 20 + j].Value = StringDecoder.DecodeText722Len18();
						sheet[2, 21 + j].Value = StringDecoder.DecodeText594Len12();
						sheet[2, 22 + j].Value = StringDecoder.DecodeText556Len8();
						sheet[2, 23 + j].Value = StringDecoder.DecodeText508Len2();
						for (int totalCol = 20; totalCol <= 23; totalCol++) {
							sheet[2, totalCol + j].Style = headerStyle;
						}
						XLCellRange titleHeaderRange = new XLCellRange(1, 1, 20 + j, 23 + j);
						sheet.MergedCells.Add(titleHeaderRange);
						sheet[1, 20 + j].Style = headerStyle;
						sheet[1, 21 + j].Style = headerStyle;
						sheet[1, 22 + j].Style = headerStyle;
						sheet[1, 23 + j].Style = headerStyle;
						j += 4;
					}

					// Each note value needs at least four fields, and fields 0 to 3 fill row 3 of
					// its group.
					for (int i = 0; i < notesValLst.Count; i++) {
						string cellRow4 = notesValLst[i];
						string[] aAddiColVal = cellRow4.Split(',');
						sheet[3, 20 + i * 4].Value = aAddiColVal[0];
						sheet[3, 21 + i * 4].Value = aAddiColVal[1];
						sheet[3, 22 + i * 4].Value = aAddiColVal[2];
						sheet[3, 23 + i * 4].Value = aAddiColVal[3];

						sheet[3, 20 + i * 4].Style = HeaderStyle;
						sheet[3, 21 + i * 4].Style = HeaderStyle;
						sheet[3, 22 + i * 4].Style = HeaderStyle;
						sheet[3, 23 + i * 4].Style = HeaderStyle;
					}
				}

				// This is the largest pair count over all additional values, and it is 0 when
				// there are none.
				int gAddMaxVal = 0;
				for (int i = 0; i < additional_dict.Count; i++) {
					string cellAddi = addiValLst[i];
					string[] aAddiColVal = cellAddi.Split(',');
					int colValAddi = int.Parse(aAddiColVal[0]);
					if (gAddMaxVal < colValAddi) {
						gAddMaxVal = colValAddi;
					}
				}

				for (int i = 0; i < gAddMaxVal; i++) {
					// For example, with one note, pair 0 starts at 20+0+4=24 and pair 1 starts at
					// 26.
					int col = 20 + i * 2 + notesValLst.Count * 4;
					XLCellRange titleHeader2 = new XLCellRange(1, 1, col, col + 1);
					XLCellRange additionalVal3 = new XLCellRange(2, 3, col, col);
					XLCellRange additionalVal4 = new XLCellRange(2, 3, col + 1, col + 1);

					sheet.MergedCells.Add(titleHeader2);
					sheet.MergedCells.Add(additionalVal3);
					sheet.MergedCells.Add(additionalVal4);

					sheet[1, col].Value = string.Concat(StringDecoder.DecodeText316Len4(), i + 1);
					sheet[2, col].Value = StringDecoder.DecodeText2434Len6();
					sheet[2, col + 1].Value = StringDecoder.DecodeText1698Len6();
					sheet[1, col].Style = headerStyle;
					sheet[1, col + 1].Style = headerStyle;
					sheet[2, col].Style = headerStyle;
					sheet[2, col + 1].Style = headerStyle;
					sheet[3, col].Style = headerStyle;
					sheet[3, col + 1].Style = headerStyle;
				}

				// Only the 19 fixed columns get their titles merged over rows 1 to 3.
				for (int firstRowStyle = 1; firstRowStyle <= 19; firstRowStyle++) {
					XLCellRange sheetRowRange = new XLCellRange(1, 3, firstRowStyle, firstRowStyle);
					sheet.MergedCells.Add(sheetRowRange);
					sheet[1, firstRowStyle].Style = sectionStyle;
				}

				// Entry j goes to row 4+j, and both dictionaries need a prefix+j key for each j.
				for (int j = 0; j < Tables_dict.Count; j++) {
					string keyTable = Tables_dict[StringDecoder.DecodeText2110Len8() + j];
					string valTable = tableVals_dict[StringDecoder.DecodeText2032Len12() + j];

					string[] fixColList = keyTable.Split(',');
					string[] fixValList = valTable.Split(',');

					for (int i = 0; i < fixColList.Count(); i++) {
						fixColList[i] = x(fixColList[i]);
					}

					for (int i = 0; i < fixValList.Count(); i++) {
						fixValList[i] = x(fixValList[i]);
					}

					sheet[4 + j, 1].Value = x(fixColList[0]);
					sheet[4 + j, 2].Value = x(fixColList[1]);
					sheet[4 + j, 3].Value = x(fixColList[2]);
					sheet[4 + j, 4].Value = x(fixColList[3]);
					sheet[4 + j, 5].Value = x(fixColList[4]);
					// fixValList needs at least 14 fields here.
					sheet[4 + j, 6].Value = x(fixValList[8]);
					sheet[4 + j, 7].Value = x(fixValList[9]);
					sheet[4 + j, 8].Value = x(fixValList[11]);
					sheet[4 + j, 9].Value = x(fixValList[0]);
					sheet[4 + j, 10].Value = x(fixValList[1]);
					sheet[4 + j, 11].Value = x(fixValList[12]);
					sheet[4 + j, 12].Value = x(fixValList[10]);
					sheet[4 + j, 13].Value = x(fixValList[13]);
					sheet[4 + j, 14].Value = x(fixValList[5]);
					sheet[4 + j, 15].Value = x(fixValList[2]);
					sheet[4 + j, 16].Value = x(fixValList[6]);
					sheet[4 + j, 17].Value = x(fixValList[3]);
					sheet[4 + j, 18].Value = x(fixValList[7]);
					sheet[4 + j, 19].Value = x(fixValList[4]);

					for (int i = 1; i <= 19; i++) {
						sheet[4 + j, i].Style = NormalStyle;
					}

					sheet[4 + j, 1].Style = labelStyle;
					sheet[4 + j, 2].Style = labelStyle;
				}

				// As in the extended layout, titles for notes found in waiveMaster are rebuilt
				// with the master value inserted.
				if (notes_dict.Count != 0) {
					for (int i = 0; i < notesLst.Count; i++) {
						if (waiveMaster.ContainsKey(notesLst[i])) {
							string retVal = waiveMaster[notesLst[i]];
							sheet[1, 20 + i * 4].Value = string.Concat(new object[] { StringDecoder.DecodeText838Len16(), i + 1, StringDecoder.DecodeText2230Len2(), retVal, StringDecoder.DecodeText344Len2() });
						}
					}
					// Merging and styling of every note group on the row happens in one pass, and
					// the lookup runs in a second pass. This reaches the same cells as the single
					// combined loop in the extended layout.
					for (int i = 0; i < waiveVal.Count; i++) {
						string cellRow9 = waiveVal[StringDecoder.DecodeText1786Len14() + i];
						string[] aLcp = cellRow9.Split(',');
						int noKeyRow = int.Parse(aLcp[0]);
						for (int j = 0; j < notesLst.Count; j++) {
							XLCellRange pRange = new XLCellRange(4 + i, 4 + i, 20 + j * 4, 23 + j * 4);
							sheet.MergedCells.Add(pRange);
							sheet[4 + i, 20 + j * 4].Style = sectionStyle;
							sheet[4 + i, 21 + j * 4].Style = sectionStyle;
							sheet[4 + i, 22 + j * 4].Style = sectionStyle;
							sheet[4 + i, 23 + j * 4].Style = sectionStyle;
						}
						for (int j = 0; j < notesLst.Count; j++) {
							// Record k uses fields 1+5k, 2+5k and 5+5k. The first record whose
							// concatenated pair equals the note key is written.
							for (int k = 0; k < noKeyRow; k++) {
								string parentt = aLcp[1 + k * 5];
								string val = aLcp[2 + k * 5];
								string lawyer = aLcp[5 + k * 5];
								if (notesLst[j] == parentt + val) {
									sheet[4 + i, 20 + j * 4].Value = x(lawyer);
									break;
								}
							}
							// A group that never got a value is restyled from sectionStyle to
							// HeaderStyle.
							if (sheet[4 + i, 20 + j * 4].Value == null) {
								sheet[4 + i, 20 + j * 4].Style = HeaderStyle;
								sheet[4 + i, 21 + j * 4].Style = HeaderStyle;
								sheet[4 + i, 22 + j * 4].Style = HeaderStyle;
								sheet[4 + i, 23 + j * 4].Style = HeaderStyle;
							}
						}
						// Progress runs up to 80 across the waiver entries.
						process = 80.0 / waiveVal.Count;
						process = process * (i + 1);
						if (step != (int)process) {
							step = (int)process;
							ProgressForm.StepProgress(ref ProgressBar, (int)process);
						}
					}
				}

				// For example, with one note and k=1, the pair goes to columns 24 and 25, under
				// header pair 0.
				for (int i = 0; i < additional_dict.Count; i++) {
					string cellRow7 = additional_dict[StringDecoder.DecodeText1374Len22() + i];
					string[] aMasterAdditional = cellRow7.Split(',');
					int noKeyRow2 = int.Parse(aMasterAdditional[0]);
					if (noKeyRow2 != 0) {
						string additionalRw = addiValLst[i];
						string[] aAddiMstVal = additionalRw.Split(',');
						int noOfRows = int.Parse(aAddiMstVal[0]);
						for (int k = 1; k <= noOfRows * 2; k += 2) {
							string strParentRw = aAddiMstVal[k];
							string strChildRw = aAddiMstVal[k + 1];
							sheet[4 + i, 19 + notesLst.Count * 4 + k].Value = x(strParentRw);
							sheet[4 + i, 19 + notesLst.Count * 4 + k + 1].Value = x(strChildRw);
							sheet[4 + i, 19 + notesLst.Count * 4 + k].Style = NormalStyle;
							sheet[4 + i, 19 + notesLst.Count * 4 + k + 1].Style = NormalStyle;
						}
						// The pairs beyond this row's count, up to gAddMaxVal, are styled so row
						// widths match.
						for (int l = noOfRows * 2 + 1; l <= gAddMaxVal * 2; l += 2) {
							sheet[4 + i, 19 + notesLst.Count * 4 + l].Style = HeaderStyle;
							sheet[4 + i, 19 + notesLst.Count * 4 + l + 1].Style = HeaderStyle;
						}
					}
					else {
						for (int l = 1; l <= gAddMaxVal * 2; l += 2) {
							sheet[4 + i, 19 + notesLst.Count * 4 + l].Style = HeaderStyle;
							sheet[4 + i, 19 + notesLst.Count * 4 + l + 1].Style = HeaderStyle;
						}
					}

					// This phase reports 80 plus up to 15.
					process = 15.0 / additional_dict.Count;
					process = process * (i + 1);
					if (step != (int)process) {
						step = (int)process;
						ProgressForm.StepProgress(ref ProgressBar, 80 + (int)process);
					}
				}
				// The header rows of the fixed columns end with headerStyle, overriding the
				// earlier sectionStyle on row 1.
				for (int j = 1; j <= 19; j++) {
					sheet[1, j].Style = headerStyle;
					sheet[2, j].Style = headerStyle;
					sheet[3, j].Style = headerStyle;
				}
				sheet[1, 1].Style = headerStyle;
				sheet[2, 1].Style = headerStyle;
				sheet[3, 1].Style = headerStyle;
			}
			ProgressForm.StepProgress(ref ProgressBar, 100);
		}
	}
}
