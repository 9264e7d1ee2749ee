/*
 * Reads an Excel workbook with C1Excel and writes its content as text files into a work folder
 * under the current directory, reporting each stage through the shared ProgressBar and
 * StatusLabel. Import drives the whole run: it checks that the file exists and can be opened, then
 * loads the book. It then runs the four table export steps in a fixed order, stopping at the first
 * one that sets an error message. After the tables, it gathers the prefixed record sheets into one
 * records file and writes the sheet definitions last. The Parse methods read a marker-based text
 * file back into dictionaries, pairing each marker line with the line that follows it. Every
 * failure path sets Environment.ExitCode to -1, so callers learn the outcome from the exit code
 * rather than a return value.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using C1.C1Excel;

namespace App
{
    /// <summary>
    /// Class for Excel Conversion
    /// </summary>
    partial class ExcelConverter
    {
        /// <summary>
        /// Assigned from outside; Import dereferences it at once, so it must be set before Import
        /// is called. It is passed to ProgressForm.StepProgress and to every export step, so all
        /// stages draw on the same bar.
        /// </summary>
        internal static ProgressBar ProgressBar;

        /// <summary>
        /// Receives a new status text at the start of each stage; like ProgressBar, it must be
        /// assigned before Import runs, or the first statement throws into the outer catch.
        /// </summary>
        internal static Label StatusLabel;

        /// <summary>
        /// Import sets this back to zero just before the record sheets are read.
        /// </summary>
        private static int sheetIndex = 0;

        private static XLStyle sectionStyle;

        private static XLStyle NormalStyle;

        private static XLStyle headerStyle;

        private static XLStyle labelStyle;

        private static XLStyle HeaderStyle;

        /// <summary>
        /// Holds the workbook path for the current import; Import sets it and then uses it for the
        /// existence check, the open test, Load and the error messages.
        /// </summary>
        private static string FilePath = null;

        /// <summary>
        /// Returns nothing; every handled failure sets ExitCode to -1, shows a message box and
        /// returns early. Any other exception lands in the outer catch, which only sets the exit
        /// code, so an unexpected error shows no message.
        /// </summary>
        public static void Import(string path)
        {
            try
            {
                // The first stage sets its label text and resets the bar to zero before any work
                // starts.
                StatusLabel.Text = (string)StringDecoder.DecodeText240Len24();
                ProgressForm.StepProgress(ref ProgressBar, 0);

                // Pumps pending window messages so the label and bar repaint, since the whole
                // conversion runs on the calling thread.
                Application.DoEvents();
                FilePath = path;
                C1XLBook book = new C1XLBook();
                // The same separator goes to every export step and to ReadRecordSheet, so all
                // output files share it.
                string separator = (string)StringDecoder.DecodeText314Len2();
                // Every output path is this folder plus a fixed name, so changing the process's
                // current directory moves all output.
                string workFolder = Directory.GetCurrentDirectory() + (string)StringDecoder.DecodeText1266Len26();

                string firstTablePath = workFolder + (string)StringDecoder.DecodeText688Len22();
                string secondTablePath = workFolder + (string)StringDecoder.DecodeText576Len18();
                string thirdTablePath = workFolder + (string)StringDecoder.DecodeText1548Len18();
                string fourthTablePath = workFolder + (string)StringDecoder.DecodeText458Len18();
                string recordsPath = workFolder + (string)StringDecoder.DecodeText108Len22();
                string definitionsPath = workFolder + (string)StringDecoder.DecodeText1326Len34();
                // Each export step gets its own empty dictionaries, which it fills as a side
                // effect. The third, fourth and record sets carry two extra dictionaries that the
                // first two tables do not use.
                Dictionary<string, string> firstKeys = new Dictionary<string, string>();
                Dictionary<string, string> firstValues = new Dictionary<string, string>();
                Dictionary<string, string> firstItems = new Dictionary<string, string>();
                Dictionary<string, int> firstCounts = new Dictionary<string, int>();
                Dictionary<string, string> secondKeys = new Dictionary<string, string>();
                Dictionary<string, string> secondValues = new Dictionary<string, string>();
                Dictionary<string, string> secondItems = new Dictionary<string, string>();
                Dictionary<string, int> secondCounts = new Dictionary<string, int>();
                Dictionary<string, string> thirdKeys = new Dictionary<string, string>();
                Dictionary<string, string> thirdValues = new Dictionary<string, string>();
                Dictionary<string, string> thirdItems = new Dictionary<string, string>();
                Dictionary<string, int> thirdCounts = new Dictionary<string, int>();
                Dictionary<string, string> thirdExtras = new Dictionary<string, string>();
                Dictionary<string, int> thirdExtraCounts = new Dictionary<string, int>();
                Dictionary<string, string> fourthKeys = new Dictionary<string, string>();
                Dictionary<string, string> fourthValues = new Dictionary<string, string>();
                Dictionary<string, string> fourthItems = new Dictionary<string, string>();
                Dictionary<string, int> fourthCounts = new Dictionary<string, int>();
                Dictionary<string, string> fourthExtras = new Dictionary<string, string>();
                Dictionary<string, int> fourthExtraCounts = new Dictionary<string, int>();
                Dictionary<string, string> recordKeys = new Dictionary<string, string>();
                Dictionary<string, string> recordValues = new Dictionary<string, string>();
                Dictionary<string, string> recordItems = new Dictionary<string, string>();
                Dictionary<string, int> recordCounts = new Dictionary<string, int>();
                Dictionary<string, string> recordExtras = new Dictionary<string, string>();
                Dictionary<string, int> recordExtraCounts = new Dictionary<string, int>();
                Dictionary<string, string> definitions = new Dictionary<string, string>();

                // [Processing Point] progressBar: 0 -> 30
                ProgressForm.StepProgress(ref ProgressBar, 30);

                // A missing file is reported with FilePath formatted into the message, and nothing
                // is loaded or written.
                if (!File.Exists(FilePath))
                {
                    Environment.ExitCode = -1;
                    MessageBox.Show(string.Format((string)StringDecoder.DecodeText1130Len54(), FilePath));
                    return;
                }
                // Opening and closing a reader at once tests that the file can be read. An
                // IOException, such as a sharing violation, is reported here instead of surfacing
                // from Load.
                try
                {
                    new StreamReader(FilePath).Close();
                }
                catch (IOException)
                {
                    Environment.ExitCode = -1;
                    MessageBox.Show(FilePath + (string)StringDecoder.DecodeText346Len74());
                    return;
                }
                book.Load(FilePath, false);

                // Stays null while steps succeed; any step that sets it makes Import report it and
                // stop. For example, if ExportSecondTable sets it, the third and fourth tables and
                // the records are never written.
                string errorMessage = null;

                // [Processing Point] progressBar: 30 -> 100
                ProgressForm.StepProgress(ref ProgressBar, 100);

                // The folder must exist before the first export writes into it; an existing folder
                // and its files are left in place.
                if (!Directory.Exists(workFolder))
                {
                    Directory.CreateDirectory(workFolder);
                }

                // Each table stage follows the same order: set the label, reset the bar to zero,
                // pump messages, export, then check errorMessage.
                StatusLabel.Text = (string)StringDecoder.DecodeText264Len18();
                ProgressForm.StepProgress(ref ProgressBar, 0);

                Application.DoEvents();
                // Writes the first table into firstTablePath and fills the four first-table
                // dictionaries through their references.
                ExportFirstTable(firstTablePath, book, separator, firstKeys, firstValues, firstItems, firstCounts, ref errorMessage, ProgressBar);
                // On error, the book is disposed before returning so the loaded workbook is
                // released; later stages never run.
                if (errorMessage != null)
                {
                    Environment.ExitCode = -1;
                    MessageBox.Show(errorMessage);
                    book.Dispose();
                    return;
                }

                StatusLabel.Text = (string)StringDecoder.DecodeText80Len18();
                ProgressForm.StepProgress(ref ProgressBar, 0);

                Application.DoEvents();
                // The second table uses the same pattern with its own path and dictionaries.
                ExportSecondTable(secondTablePath, book, separator, secondKeys, secondValues, secondItems, secondCounts, ref errorMessage, ProgressBar);
                if (errorMessage != null)
                {
                    Environment.ExitCode = -1;
                    MessageBox.Show(errorMessage);
                    book.Dispose();
                    return;
                }

                StatusLabel.Text = (string)StringDecoder.DecodeText2772Len18();
                ProgressForm.StepProgress(ref ProgressBar, 0);

                Application.DoEvents();
                // The third and fourth tables also take an extra pair of dictionaries, which the
                // first two tables do not.
                ExportThirdTable(thirdTablePath, book, separator, thirdKeys, thirdValues, thirdItems, thirdCounts, thirdExtras, thirdExtraCounts, ref errorMessage, ProgressBar);
                if (errorMessage != null)
                {
                    Environment.ExitCode = -1;
                    MessageBox.Show(errorMessage);
                    book.Dispose();
                    return;
                }

                StatusLabel.Text = (string)StringDecoder.DecodeText2642Len18();
                ProgressForm.StepProgress(ref ProgressBar, 0);

                Application.DoEvents();
                // The fourth table is the last of the fixed table stages; its failure stops the
                // run before any record sheet is touched.
                ExportFourthTable(fourthTablePath, book, separator, fourthKeys, fourthValues, fourthItems, fourthCounts, fourthExtras, fourthExtraCounts, ref errorMessage, ProgressBar);
                if (errorMessage != null)
                {
                    Environment.ExitCode = -1;
                    MessageBox.Show(errorMessage);
                    book.Dispose();
                    return;
                }

                StatusLabel.Text = (string)StringDecoder.DecodeText2530Len28();
                ProgressForm.StepProgress(ref ProgressBar, 0);

                Application.DoEvents();
                // Opening with append set to false and closing at once leaves an empty records
                // file, using the encoding named by StringDecoder. If no record sheet has rows,
                // this empty file is what remains.
                StreamWriter writer = new StreamWriter(recordsPath, false, Encoding.GetEncoding((string)StringDecoder.DecodeText2344Len18()));
                writer.Close();
                // rowCount is passed by ref to every CountSheetRows call. recordHeader and
                // recordColumns start empty and are filled by ReadRecordSheet through ref.
                int rowCount = 0;
                string recordHeader = "";
                string recordColumns = "";
                // First pass: only sheets whose names start with the fixed prefix are counted;
                // each is looked up again by its own name through FindSheetByName.
                for (int i = 0; i < book.Sheets.Count; i++)
                {
                    if (book.Sheets[i].Name.StartsWith((string)StringDecoder.DecodeText2198Len14()))
                    {
                        CountSheetRows(FindSheetByName(book, book.Sheets[i].Name), ref rowCount);
                    }
                }
                // With a zero count, record reading and export are skipped entirely, but the sheet
                // definitions are still written.
                if (rowCount != 0)
                {
                    // Reset before the second pass so every import starts from zero.
                    sheetIndex = 0;

                    // Second pass: every matching sheet is read in workbook order into the same
                    // record dictionaries, so each sheet adds to what earlier sheets filled. An
                    // error from any sheet stops the run before the export.
                    for (int j = 0; j < book.Sheets.Count; j++)
                    {
                        if (book.Sheets[j].Name.StartsWith((string)StringDecoder.DecodeText2198Len14()))
                        {
                            ReadRecordSheet(book.Sheets[j], separator, recordKeys, recordValues, recordItems, recordCounts, recordExtras, recordExtraCounts, ref recordHeader, ref recordColumns, ref errorMessage, ProgressBar);
                            if (errorMessage != null)
                            {
                                Environment.ExitCode = -1;
                                MessageBox.Show(errorMessage);
                                book.Dispose();
                                return;
                            }
                        }
                    }

                    // Runs once after all sheets are read, with the total from the first pass so
                    // its progress covers every record sheet together.
                    ExportRecordsWithProgress(rowCount, recordsPath, recordKeys, recordValues, recordItems, recordCounts, recordExtras, recordExtraCounts, recordHeader, recordColumns, ref errorMessage, ProgressBar);
                    if (errorMessage != null)
                    {
                        Environment.ExitCode = -1;
                        MessageBox.Show(errorMessage);
                        book.Dispose();
                        return;
                    }
                }

                // Runs whether or not any records were written, and nothing checks errorMessage
                // after it.
                ExportSheetDefinitions(book, definitionsPath, definitions);
                // The book is disposed here on the success path; the early returns above dispose
                // it themselves.
                book.Dispose();
            }
            catch (Exception)
            {
                Environment.ExitCode = -1;
                return;
            }
        }

        /// <summary>
        /// Fills lookup from a comma-separated reader, keyed by the first two fields joined and
        /// holding the third as the value. For example, "A,B,C" gives key "AB" and value "C". The
        /// first line is a header and is dropped. A key seen again keeps its first value, so
        /// "A,BC,x" and "AB,C,y" both map to "ABC" and only x is stored. The reader is closed on
        /// return, so the caller cannot use it afterwards.
        /// </summary>
        private static void LoadLookup(StreamReader reader, Dictionary<string, string> lookup)
        {
            // Consumes the header line so it never becomes an entry.
            string line = reader.ReadLine();
            // Peek returns -1 at end of stream, which ends the loop without reading past the last
            // line.
            while (reader.Peek() >= 0)
            {
                line = reader.ReadLine();
                string text = line;
                // A line needs at least three comma fields; with fewer, the field index throws and
                // the exception goes to the caller.
                string[] fields = text.Split(new char[] { ',' });
                if (!lookup.ContainsKey(fields[0] + fields[1]))
                {
                    lookup.Add(fields[0] + fields[1], fields[2]);
                }
            }
            reader.Close();
        }

        /// <summary>
        /// Reads a marker-based text file in two passes. The first pass takes the first, third and
        /// fifth lines as the count, key and value markers. The second pass rewinds and scans every
        /// line, pairing each marker line with the line after it. Key and value lines go to keys
        /// and values under a fixed prefix plus a running index. Group lines are decoded into
        /// groups, and every item is also stored once in entries. keyColumns and valueColumns come
        /// from the marker lines themselves.
        /// </summary>
        private static void ParseFirstTable(StreamReader reader, Dictionary<string, string> keys,
            Dictionary<string, string> values, Dictionary<string, string> groups, Dictionary<string, string> entries,
            ref string[] keyColumns, ref string[] valueColumns, ref int count)
        {
            int keyIndex = 0;
            int valueIndex = 0;
            int groupIndex = 0;

            // Reset first so count stays zero when the file holds no count marker.
            count = 0;

            // A null first line means an empty file; nothing is parsed, the arrays keep what the
            // caller passed, and the reader is still closed below.
            string line = reader.ReadLine();
            if (line != null)
            {
                string countMarker = line;

                // The second and fourth lines are skipped, so only the odd header lines act as
                // markers.
                line = reader.ReadLine();
                line = reader.ReadLine();
                string keyMarker = line;

                line = reader.ReadLine();
                line = reader.ReadLine();
                string valueMarker = line;

                // The sixth and seventh lines are read and dropped; they play no role as markers.
                line = reader.ReadLine();
                line = reader.ReadLine();

                // Rewinding the base stream alone is not enough, because StreamReader keeps its
                // own buffer and decoder state. Discarding them makes the next ReadLine start
                // again at the first line.
                reader.ReadToEnd();

                reader.BaseStream.Seek(0, SeekOrigin.Begin);

                reader.DiscardBufferedData();

                // Drops the first two characters of each marker and splits the rest on commas, so
                // a marker "XYa,b" gives {"a","b"}.
                keyColumns = keyMarker.Substring(2).Split(new char[] { ',' });
                valueColumns = valueMarker.Substring(2).Split(new char[] { ',' });

                // The rescan starts at the first line, so the header marker lines match
                // themselves; the line after the count marker becomes the count. The checks below
                // are not exclusive: once a check replaces line with the following line, that new
                // line is also tested by the later checks.
                while (reader.Peek() >= 0)
                {
                    line = reader.ReadLine();

                    if (line.StartsWith(countMarker))
                    {
                        line = reader.ReadLine();
                        // The line after a count marker must be a plain integer; anything else
                        // makes int.Parse throw to the caller. A later count marker overwrites an
                        // earlier count.
                        count = int.Parse(line);
                    }

                    if (line.StartsWith(keyMarker))
                    {
                        line = reader.ReadLine();
                        // Keys are named with a fixed prefix plus 0, 1, 2 and so on in file order,
                        // so Add cannot meet a duplicate within one call.
                        keys.Add((string)StringDecoder.DecodeText2110Len8() + keyIndex, line);
                        keyIndex++;
                    }

                    if (line.StartsWith(valueMarker))
                    {
                        line = reader.ReadLine();
                        values.Add((string)StringDecoder.DecodeText2032Len12() + valueIndex, line);
                        valueIndex++;
                    }

                    // A group line that splits into exactly two comma fields is an empty group and
                    // gets a fixed placeholder value. Any other group line takes its items from
                    // the next line.
                    if (line.StartsWith((string)StringDecoder.DecodeText1580Len20()))
                    {
                        string[] parts = line.Split(new char[] { ',' });
                        if (parts.Length == 2)
                        {
                            line = (string)StringDecoder.DecodeText282Len2();
                            groups.Add((string)StringDecoder.DecodeText1786Len14() + groupIndex, line);
                            groupIndex++;
                        }
                        else
                        {
                            line = reader.ReadLine();

                            string firstItem = null;
                            string otherItems = null;

                            // The item line is a count followed by five fields per item, each
                            // ending in a comma: id, name, kind, type and text. For example,
                            // "1,7,n,k,t,x," gives one item with id 7 and text x. A field with no
                            // comma after it makes IndexOf return -1, and Substring then throws.
                            string itemCount = line.Substring(0, line.IndexOf(','));
                            line = line.Substring(itemCount.Length + 1);

                            // A count of zero skips the loop, so the group value becomes an empty
                            // string, since both parts stay null.
                            for (int i = 0; i < int.Parse(itemCount); i++)
                            {
                                string id = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(id.Length + 1);

                                string name = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(name.Length + 1);

                                string kind = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(kind.Length + 1);

                                string type = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(type.Length + 1);

                                string text;
                                // When type equals the fixed type string, text is length-prefixed:
                                // digits, a space, then exactly that many characters, then one
                                // skipped separator. For example, "5 a,b,c," gives text "a,b,c",
                                // so this form lets text contain commas.
                                if (type == (string)StringDecoder.DecodeText1704Len12())
                                {
                                    string textLength = line.Substring(0, line.IndexOf(' '));
                                    line = line.Substring(textLength.Length + 1);

                                    text = line.Substring(0, int.Parse(textLength));
                                    line = line.Substring(text.Length + 1);
                                }
                                else
                                {
                                    text = line.Substring(0, line.IndexOf(','));
                                    line = line.Substring(text.Length + 1);
                                }

                                // The first item is prefixed with the item count. Later items are
                                // appended, each preceded by the same joining string, so a group
                                // reads count, item1, item2 and so on.
                                if (i == 0)
                                {
                                    firstItem = itemCount + (string)StringDecoder.DecodeText808Len2() + id
                                        + (string)StringDecoder.DecodeText808Len2() + name
                                        + (string)StringDecoder.DecodeText808Len2() + kind
                                        + (string)StringDecoder.DecodeText808Len2() + type
                                        + (string)StringDecoder.DecodeText808Len2() + text;
                                }
                                else
                                {
                                    otherItems = otherItems + (string)StringDecoder.DecodeText808Len2() + id
                                        + (string)StringDecoder.DecodeText808Len2() + name
                                        + (string)StringDecoder.DecodeText808Len2() + kind
                                        + (string)StringDecoder.DecodeText808Len2() + type
                                        + (string)StringDecoder.DecodeText808Len2() + text;
                                }

                                // Entries are keyed by id joined with name, without the count; the
                                // first occurrence across all groups wins, and later ones are
                                // ignored.
                                if (!entries.ContainsKey(id + name))
                                {
                                    entries.Add(id + name,
                                        id + (string)StringDecoder.DecodeText808Len2() + name
                                        + (string)StringDecoder.DecodeText808Len2() + kind
                                        + (string)StringDecoder.DecodeText808Len2() + type
                                        + (string)StringDecoder.DecodeText808Len2() + text);
                                }
                            }

                            // Stores the whole joined group under a fixed prefix plus a running
                            // group index.
                            groups.Add((string)StringDecoder.DecodeText1786Len14() + groupIndex, firstItem + otherItems);
                            groupIndex++;
                        }
                    }
                }
            }

            // Closes the reader on both the empty and non-empty paths, so the caller's reader
            // cannot be reused.
            reader.Close();
        }

        /// <summary>
        /// Reads the same marker-based format with the same two-pass scan as ParseFirstTable and
        /// fills the same kinds of outputs. The only difference is that the reader is closed inside
        /// the non-empty branch, so a file with no first line leaves the reader open.
        /// </summary>
        private static void ParseSecondTable(StreamReader reader, Dictionary<string, string> keys,
            Dictionary<string, string> values, Dictionary<string, string> groups, Dictionary<string, string> entries,
            ref string[] keyColumns, ref string[] valueColumns, ref int count)
        {
            int keyIndex = 0;
            int valueIndex = 0;
            int groupIndex = 0;

            count = 0;

            // A null first line skips everything, including the Close call at the end of the
            // branch.
            string line = reader.ReadLine();
            if (line != null)
            {
                string countMarker = line;

                line = reader.ReadLine();
                line = reader.ReadLine();
                string keyMarker = line;

                line = reader.ReadLine();
                line = reader.ReadLine();
                string valueMarker = line;

                line = reader.ReadLine();
                line = reader.ReadLine();

                // The same rewind as the first table: the base stream goes back to the start, and
                // the reader's buffer is discarded so that reading restarts at the first line.
                reader.ReadToEnd();

                reader.BaseStream.Seek(0, SeekOrigin.Begin);

                reader.DiscardBufferedData();

                keyColumns = keyMarker.Substring(2).Split(new char[] { ',' });
                valueColumns = valueMarker.Substring(2).Split(new char[] { ',' });

                while (reader.Peek() >= 0)
                {
                    line = reader.ReadLine();

                    // As in the first table, the marker checks are not exclusive: the line read
                    // after one marker is also tested against the markers that follow.
                    if (line.StartsWith(countMarker))
                    {
                        line = reader.ReadLine();
                        count = int.Parse(line);
                    }

                    if (line.StartsWith(keyMarker))
                    {
                        line = reader.ReadLine();
                        keys.Add((string)StringDecoder.DecodeText2110Len8() + keyIndex, line);
                        keyIndex++;
                    }

                    if (line.StartsWith(valueMarker))
                    {
                        line = reader.ReadLine();
                        values.Add((string)StringDecoder.DecodeText2032Len12() + valueIndex, line);
                        valueIndex++;
                    }

                    if (line.StartsWith((string)StringDecoder.DecodeText1580Len20()))
                    {
                        // Exactly two comma fields means an empty group with the fixed
                        // placeholder; otherwise the next line holds the count-prefixed items.
                        string[] parts = line.Split(new char[] { ',' });
                        if (parts.Length == 2)
                        {
                            line = (string)StringDecoder.DecodeText282Len2();
                            groups.Add((string)StringDecoder.DecodeText1786Len14() + groupIndex, line);
                            groupIndex++;
                        }
                        else
                        {
                            line = reader.ReadLine();

                            string firstItem = null;
                            string otherItems = null;

                            string itemCount = line.Substring(0, line.IndexOf(','));
                            line = line.Substring(itemCount.Length + 1);

                            for (int i = 0; i < int.Parse(itemCount); i++)
                            {
                                string id = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(id.Length + 1);

                                string name = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(name.Length + 1);

                                string kind = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(kind.Length + 1);

                                string type = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(type.Length + 1);

                                string text;
                                // Length-prefixed text works as in the first table: the number
                                // before the space sets how many characters are taken, commas
                                // included.
                                if (type == (string)StringDecoder.DecodeText1704Len12())
                                {
                                    string textLength = line.Substring(0, line.IndexOf(' '));
                                    line = line.Substring(textLength.Length + 1);

                                    text = line.Substring(0, int.Parse(textLength));
                                    line = line.Substring(text.Length + 1);
                                }
                                else
                                {
                                    text = line.Substring(0, line.IndexOf(','));
                                    line = line.Substring(text.Length + 1);
                                }

                                if (i == 0)
                                {
                                    firstItem = itemCount + (string)StringDecoder.DecodeText808Len2() + id
                                        + (string)StringDecoder.DecodeText808Len2() + name
                                        + (string)StringDecoder.DecodeText808Len2() + kind
                                        + (string)StringDecoder.DecodeText808Len2() + type
                                        + (string)StringDecoder.DecodeText808Len2() + text;
                                }
                                else
                                {
                                    otherItems = otherItems + (string)StringDecoder.DecodeText808Len2() + id
                                        + (string)StringDecoder.DecodeText808Len2() + name
                                        + (string)StringDecoder.DecodeText808Len2() + kind
                                        + (string)StringDecoder.DecodeText808Len2() + type
                                        + (string)StringDecoder.DecodeText808Len2() + text;
                                }

                                // Entries keep only the first definition of each id and name pair.
                                if (!entries.ContainsKey(id + name))
                                {
                                    entries.Add(id + name,
                                        id + (string)StringDecoder.DecodeText808Len2() + name
                                        + (string)StringDecoder.DecodeText808Len2() + kind
                                        + (string)StringDecoder.DecodeText808Len2() + type
                                        + (string)StringDecoder.DecodeText808Len2() + text);
                                }
                            }

                            groups.Add((string)StringDecoder.DecodeText1786Len14() + groupIndex, firstItem + otherItems);
                            groupIndex++;
                        }
                    }
                }

                // Reached only when the file had a first line.
                reader.Close();
            }
        }

        /// <summary>
        /// Extends the first-table format with a second kind of marker. Any line that contains a
        /// fixed text anywhere is stored in markers, and the line after it goes to markerValues,
        /// both under fixed prefixes with a shared running index. The header is two lines longer,
        /// but the markers are still taken from the first, third and fifth lines. Keys, values,
        /// groups, entries and the column arrays are filled exactly as in ParseFirstTable.
        /// </summary>
        private static void ParseThirdTable(StreamReader reader, Dictionary<string, string> keys,
            Dictionary<string, string> values, Dictionary<string, string> groups, Dictionary<string, string> entries, Dictionary<string, string> markers, Dictionary<string, string> markerValues,
            ref string[] keyColumns, ref string[] valueColumns, ref int count)
        {
            int keyIndex = 0;
            int valueIndex = 0;
            int groupIndex = 0;
            // markerIndex numbers markers and markerValues together, so the n-th marker line and
            // the line after it share index n.
            int markerIndex = 0;

            count = 0;

            string line = reader.ReadLine();
            if (line != null)
            {
                string countMarker = line;

                line = reader.ReadLine();
                line = reader.ReadLine();
                string keyMarker = line;

                line = reader.ReadLine();
                line = reader.ReadLine();
                string valueMarker = line;

                line = reader.ReadLine();
                line = reader.ReadLine();

                // Two more header lines are read and dropped compared with the first table; they
                // do not affect which lines serve as markers.
                line = reader.ReadLine();
                line = reader.ReadLine();
                reader.ReadToEnd();

                // Rewinding and discarding the buffer restart the scan at the first line, as in
                // the other parsers.
                reader.BaseStream.Seek(0, SeekOrigin.Begin);

                reader.DiscardBufferedData();

                keyColumns = keyMarker.Substring(2).Split(new char[] { ',' });
                valueColumns = valueMarker.Substring(2).Split(new char[] { ',' });

                while (reader.Peek() >= 0)
                {
                    line = reader.ReadLine();

                    if (line.StartsWith(countMarker))
                    {
                        line = reader.ReadLine();
                        count = int.Parse(line);
                    }

                    if (line.StartsWith(keyMarker))
                    {
                        line = reader.ReadLine();
                        keys.Add((string)StringDecoder.DecodeText2110Len8() + keyIndex, line);
                        keyIndex++;
                    }

                    if (line.StartsWith(valueMarker))
                    {
                        line = reader.ReadLine();
                        values.Add((string)StringDecoder.DecodeText2032Len12() + valueIndex, line);
                        valueIndex++;
                    }

                    // Unlike the other checks, this one matches the text anywhere in the line, not
                    // only at its start.
                    if (0 <= line.IndexOf((string)StringDecoder.DecodeText1602Len16()))
                    {
                        string[] parts = line.Split(new char[] { ',' });
                        // Both branches store the same thing: the marker line itself, then the
                        // following line as its value.
                        if (parts.Length == 2)
                        {
                            markers.Add((string)StringDecoder.DecodeText2270Len14() + markerIndex, line);
                            // The value line replaces line, so the group check below tests the
                            // value line rather than the marker line.
                            line = reader.ReadLine();
                            markerValues.Add((string)StringDecoder.DecodeText1374Len22() + markerIndex, line);
                            markerIndex++;
                        }
                        else
                        {
                            markers.Add((string)StringDecoder.DecodeText2270Len14() + markerIndex, line);
                            line = reader.ReadLine();
                            markerValues.Add((string)StringDecoder.DecodeText1374Len22() + markerIndex, line);
                            markerIndex++;
                        }
                    }

                    // Groups are parsed exactly as in the first table: an empty-group placeholder,
                    // or count-prefixed items from the next line.
                    if (line.StartsWith((string)StringDecoder.DecodeText1580Len20()))
                    {
                        string[] parts = line.Split(new char[] { ',' });
                        if (parts.Length == 2)
                        {
                            line = (string)StringDecoder.DecodeText282Len2();
                            groups.Add((string)StringDecoder.DecodeText1786Len14() + groupIndex, line);
                            groupIndex++;
                        }
                        else
                        {
                            line = reader.ReadLine();

                            string firstItem = null;
                            string otherItems = null;

                            string itemCount = line.Substring(0, line.IndexOf(','));
                            line = line.Substring(itemCount.Length + 1);

                            for (int i = 0; i < int.Parse(itemCount); i++)
                            {
                                string id = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(id.Length + 1);

                                string name = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(name.Length + 1);

                                string kind = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(kind.Length + 1);

                                string type = line.Substring(0, line.IndexOf(','));
                                line = line.Substring(type.Length + 1);

                                string text;
                                // For the fixed type string, the text is read by its declared
                                // length rather than up to the next comma.
                                if (type == (string)StringDecoder.DecodeText1704Len12())
                                {
                                    string textLength = line.Substring(0, line.IndexOf(' '));
                                    line = line.Substring(textLength.Length + 1);

                                    text = line.Substring(0, int.Parse(textLength));
                                    line = line.Substring(text.Length + 1);
                                }
                                else
                                {
                                    text = line.Substring(0, line.IndexOf(','));
                                    line = line.Substring(text.Length + 1);
                                }

                                if (i == 0)
                                {
                                    firstItem = itemCount + (string)StringDecoder.DecodeText808Len2() + id
                                        + (string)StringDecoder.DecodeText808Len2() + name
                                        + (string)StringDecoder.DecodeText808Len2() + kind
                                        + (string)StringDecoder.DecodeText808Len2() + type
                                        + (string)StringDecoder.DecodeText808Len2() + text;
                                }
                                else
                                {
                                    otherItems = otherItems + (string)StringDecoder.DecodeText808Len2() + id
                                        + (string)StringDecoder.DecodeText808Len2() + name
                                        + (string)StringDecoder.DecodeText808Len2() + kind
                                        + (string)StringDecoder.DecodeText808Len2() + type
                                        + (string)StringDecoder.DecodeText808Len2() + text;
                                }

                                // As in the other parsers, entries keep only the first definition
                                // of each id and name pair.
                                if (!entries.ContainsKey(id + name))
                                {
                                    entries.Add(id + name,
                                        id + (string)StringDecoder.DecodeText808Len2() + name
                                        + (string)StringDecoder.DecodeText808Len2() + kind
                                        + (string)StringDecoder.DecodeText808Len2() + type
                                        + (string)StringDecoder.DecodeText808Len2() + text);
                                }
                            }

                            groups.Add((string)StringDecoder.DecodeText1786Len14() + groupIndex, firstItem + otherItems);
                            groupIndex++;
                        }
                    }
                }
            }

            // Closes the reader on both paths, including for an empty file.
            reader.Close();
        }
    }
}
