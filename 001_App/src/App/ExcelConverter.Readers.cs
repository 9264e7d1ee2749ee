/*
 * Reads a sectioned text file through a StreamReader in two passes. The first pass reads the
 * opening lines at fixed positions to learn three tag lines and the column lists, then rewinds the
 * stream. The second pass scans line by line, matches each line against those tags and against
 * markers from StringDecoder, and stores the line that follows, or a parsed item list, in
 * dictionaries keyed by a prefix plus a running counter. ParseRecords fills the flat dictionaries
 * its caller passes in. ParseDocument gathers working dictionaries per group and hands them to
 * Def_Mapping under a key taken from the group's first item-type line. The GetTable overloads look
 * up one stored inner table.
 */
using System;
using System.IO;
using System.Windows.Forms;

using System.Collections.Generic;
using System.Linq;

namespace App
{
    partial class ExcelConverter
    {
        #region 공통 리더 함수
        /// <summary>
        /// 파일의 각 섹션을 읽어 Dictionary에 담는다
        /// </summary>
        /// <param name="sr">라인을 읽은 상태를 유지시켜주는 스트림</param>
        /// <param name="prevList">[Prev] 섹션 다음 라인</param>
        /// <param name="recipeList">[Rcp] 섹션 다음 라인</param>
        /// <param name="definitionRows">Definition row 전체 문자열</param>
        /// <param name="definitionItems">중복 없는 Definition 항목</param>
        /// <param name="sectionHeaders">섹션 헤더 라인</param>
        /// <param name="sectionValues">섹션 헤더 다음 라인</param>
        /// <param name="prevColumns">[Prev] 헤더의 컬럼</param>
        /// <param name="recipeColumns">[Rcp] 헤더의 컬럼</param>
        /// <param name="headerFlag">헤더 플래그 번호</param>
        private static void ParseRecords(StreamReader sr, Dictionary<string, string> prevList, Dictionary<string, string> recipeList, Dictionary<string, string> definitionRows, Dictionary<string, string> definitionItems, Dictionary<string, string> sectionHeaders, Dictionary<string, string> sectionValues, ref string[] prevColumns, ref string[] recipeColumns, ref int headerFlag)
        {
            // Running counters give each stored entry a distinct key suffix (0, 1, 2, ...), so
            // Dictionary.Add does not throw on keys made within this call. It still throws if the
            // caller's dictionaries already hold the same keys.
            int rcpIter = 0;

            // Shared by sectionHeaders and sectionValues, so a header and the value line after it
            // always get the same suffix.
            int prevNewIterMax = 0;
            int rcpNewIter = 0;

            int prev_NewIter = 0;

            //
            //-->
            // 파일 가져오기.
            //
            //-->
            headerFlag = 0;
            string str;
            // 디파인과 구분을 위한 헤더 파일
            string strDefinition;
            string strPrevious;
            string strRecipe;
            // An empty file skips all parsing, leaves headerFlag at 0, and only closes the reader.
            if (null != (str = sr.ReadLine()))
            {
                // 헤더 읽기
                strDefinition = str;
                str = sr.ReadLine();  // 공백만큼 읽기
                str = sr.ReadLine();  // 공백만큼 읽기
                strPrevious = str;
                str = sr.ReadLine();  // 공백만큼 읽기
                str = sr.ReadLine();  // 공백만큼 읽기
                strRecipe = str;
                str = sr.ReadLine();  // 공백만큼 읽기
                str = sr.ReadLine();  // 공백만큼 읽기
                str = sr.ReadLine();  // 공백만큼 읽기
                str = sr.ReadLine();  // 공백만큼 읽기
                sr.ReadLine();        // 공백만큼 읽기
                // 처음으로 돌아감
                sr.BaseStream.Seek(0, SeekOrigin.Begin);
                // StreamReader buffers ahead of the base stream, so after the Seek its buffer must
                // be discarded. Otherwise the next reads would return stale buffered text instead
                // of the file's start.
                sr.DiscardBufferedData();
                sr.ReadLine(); //Header

                // 나눠진 Definition의 집합
                prevColumns = strPrevious.Substring(2).Split(',');
                // Drops the first two characters of each tag line before splitting on commas. For
                // example, "XYA,B,C" gives the columns A, B and C.
                recipeColumns = strRecipe.Substring(2).Split(',');
                // Peek returns -1 only at end of stream, so every remaining line is visited once.
                // Lines consumed inside a branch are not tested again as tag lines.
                while (sr.Peek() >= 0)
                {
                    //
                    //-->
                    // 한 줄씩 읽기
                    //
                    //-->
                    str = sr.ReadLine();

                    // [TITLE] 파일 헤더 테그가 존재한다면
                    if (str.StartsWith(strDefinition))
                    {
                        // The line after the definition tag must be an integer, or int.Parse
                        // throws. The checks that follow in this iteration test this value line,
                        // not the tag line.
                        str = sr.ReadLine();

                        // 문자열을 숫자로 변환함
                        headerFlag = int.Parse(str);
                    }

                    // Dictionary의 Key와 mapping할 리스트를 만든다.
                    if (str.StartsWith(strPrevious))
                    {
                        str = sr.ReadLine();
                        // Stores the line after the previous tag under the StringDecoder prefix
                        // plus the counter, such as prefix+"0" and then prefix+"1".
                        prevList.Add((string)StringDecoder.DecodeText2110Len8() + prev_NewIter, str);
                        prev_NewIter++;
                    }

                    if (str.StartsWith(strRecipe))
                    {
                        str = sr.ReadLine();
                        // Same pattern for the recipe tag, with its own prefix and counter.
                        recipeList.Add((string)StringDecoder.DecodeText2032Len12() + rcpIter, str);
                        rcpIter++;
                    }

                    // This match uses IndexOf, so the marker may appear anywhere in the line,
                    // unlike the StartsWith checks. Either branch stores the marker line as a
                    // header and the next line as its value under the same counter.
                    if (str.IndexOf((string)StringDecoder.DecodeText1602Len16()) >= 0)
                    {
                        string[] strarry = str.Split(',');

                        if (strarry.Length == 2)
                        {
                            sectionHeaders.Add((string)StringDecoder.DecodeText2270Len14() + prevNewIterMax, str);

                            str = sr.ReadLine();
                            sectionValues.Add((string)StringDecoder.DecodeText1374Len22() + prevNewIterMax, str);
                            prevNewIterMax++;
                        }
                        else
                        {
                            sectionHeaders.Add((string)StringDecoder.DecodeText2270Len14() + prevNewIterMax, str);

                            str = sr.ReadLine();
                            sectionValues.Add((string)StringDecoder.DecodeText1374Len22() + prevNewIterMax, str);
                            prevNewIterMax++;
                        }
                    }

                    // Definition 항목인지 확인
                    if (str.StartsWith((string)StringDecoder.DecodeText1580Len20()))
                    {
                        // A marker line with exactly two comma fields stores a StringDecoder
                        // constant as the definition row and reads no further line. Any other
                        // field count means the next line holds the item list.
                        string[] strarypath = str.Split(',');

                        if (strarypath.Length == 2)
                        {
                            str = (string)StringDecoder.DecodeText282Len2();
                            definitionRows.Add((string)StringDecoder.DecodeText1786Len14() + rcpNewIter, str);
                            rcpNewIter++;
                        }
                        else
                        {
                            // The item line has the form count,group,type,value,qtype,qvalue,...
                            // Each field is taken up to the next comma and then cut off together
                            // with that comma.
                            str = sr.ReadLine();
                            int iterPrevDef;
                            string tempStr;
                            string strFirst = null;
                            string strRest = null;

                            // Definition 개수 가져옴
                            tempStr = str.Substring(0, str.IndexOf(','));
                            // Removes the count and its comma, so str starts at the first item.
                            str = str.Substring(tempStr.Length + 1);

                            // The count is parsed again on each pass. A non-numeric count throws,
                            // and a count larger than the items present makes IndexOf return -1,
                            // so Substring throws.
                            for (iterPrevDef = 0; iterPrevDef < int.Parse(tempStr); iterPrevDef++)
                            {
                                string strActGroup; // activityGroup
                                string strActType;  // activityType
                                string strValue;    // Value
                                string strQType;    // Qtype
                                string strQValue;   // Qvalue
                                string strLength;

                                // 1개의 Definition 정보찾기.
                                strActGroup = str.Substring(0, str.IndexOf(','));
                                // Because each field ends at a comma, the last field of the last
                                // item also needs a trailing comma, or IndexOf finds none and
                                // Substring throws.
                                str = str.Substring(strActGroup.Length + 1);
                                strActType = str.Substring(0, str.IndexOf(','));
                                str = str.Substring(strActType.Length + 1);
                                strValue = str.Substring(0, str.IndexOf(','));
                                str = str.Substring(strValue.Length + 1);
                                strQType = str.Substring(0, str.IndexOf(','));
                                str = str.Substring(strQType.Length + 1);

                                // For this qtype the value is length-prefixed, so it may contain
                                // commas. For example, the remainder "5 a,b,c,next" gives length 5
                                // and value "a,b,c", then one separator character is skipped,
                                // leaving "next".
                                if (strQType == (string)StringDecoder.DecodeText1704Len12())
                                {
                                    // "길이 값" 형태: 앞의 길이만큼 값을 자른다
                                    strLength = str.Substring(0, str.IndexOf(' '));
                                    str = str.Substring(strLength.Length + 1);
                                    strQValue = str.Substring(0, int.Parse(strLength));
                                    str = str.Substring(strQValue.Length + 1);
                                }
                                else
                                {
                                    // For other qtypes the value simply runs up to the next comma.
                                    strQValue = str.Substring(0, str.IndexOf(','));
                                    str = str.Substring(strQValue.Length + 1);
                                }

                                // The first item is joined after the count; later items are
                                // appended to strRest with the same separator.
                                if (iterPrevDef == 0)
                                {
                                    strFirst = tempStr +
                                    (string)StringDecoder.DecodeText808Len2() + strActGroup +
                                    (string)StringDecoder.DecodeText808Len2() + strActType +
                                    (string)StringDecoder.DecodeText808Len2() + strValue +
                                    (string)StringDecoder.DecodeText808Len2() + strQType +
                                    (string)StringDecoder.DecodeText808Len2() + strQValue;
                                }
                                else
                                {
                                    strRest = strRest +
                                    (string)StringDecoder.DecodeText808Len2() + strActGroup +
                                    (string)StringDecoder.DecodeText808Len2() + strActType +
                                    (string)StringDecoder.DecodeText808Len2() + strValue +
                                    (string)StringDecoder.DecodeText808Len2() + strQType +
                                    (string)StringDecoder.DecodeText808Len2() + strQValue;
                                }

                                // The key joins group and type with no separator. Only the first
                                // item seen for a key is kept, and later duplicates are skipped
                                // without error.
                                if (!definitionItems.ContainsKey(strActGroup + strActType))
                                {
                                    definitionItems.Add(strActGroup + strActType,
                                    strActGroup +
                                    (string)StringDecoder.DecodeText808Len2() + strActType +
                                    (string)StringDecoder.DecodeText808Len2() + strValue +
                                    (string)StringDecoder.DecodeText808Len2() + strQType +
                                    (string)StringDecoder.DecodeText808Len2() + strQValue);
                                }
                            }
                            // The concatenation of null strings yields an empty string, so a count
                            // of 0 stores "" rather than the count.
                            definitionRows.Add((string)StringDecoder.DecodeText1786Len14() + rcpNewIter, strFirst + strRest);
                            rcpNewIter++;
                        }
                    }
                }
            }
            // 마지막으로 닫기
            sr.Close();
        }

        /// <summary>
        /// Scans the same layout as ParseRecords but splits the file into groups, one per
        /// previous-tag line. When a new group starts and once more at the end, it passes seven
        /// working dictionaries to Def_Mapping with their caller-side targets, under the first
        /// field of the group's first item-type line. Prev_Def and Rcp_Def receive the column
        /// lists, and header_flag receives the value after the definition tag.
        /// </summary>
        private static void ParseDocument(StreamReader sr,
            Dictionary<string, Dictionary<string, string>> Def_Mapping1, Dictionary<string, Dictionary<string, string>> Def_Mapping2,
            Dictionary<string, Dictionary<string, string>> Def_Mapping3, Dictionary<string, Dictionary<string, string>> Def_Mapping4,
            ref string[] Prev_Def, ref string[] Rcp_Def,
            Dictionary<string, Dictionary<string, string>> Def_Mapping5, Dictionary<string, Dictionary<string, string>> Def_Mapping6, Dictionary<string, Dictionary<string, int>> Def_Mapping7
            , ref int header_flag)
        {
            string strKey;

            // The counters are never reset when a group is handed off, so key suffixes keep rising
            // across groups.
            int prev_Def_Map_1_Key = 0; // Map 1 의 횟수
            int prev_Def_Map_2_Key = 0; // Map 2 의 횟수

            int rcp_Def_Map_3_Key = 0; // Map 3 의 횟수
            int rcp_Def_Map_5_Key = 0; // Map 5 의 횟수

            // Stays 0 if the definition tag never appears.
            header_flag = 0;

            //
            //-->
            // 파일 가져오기.
            //
            //-->
            Dictionary<string, string> Prev_Def_Mapping1 = new Dictionary<string, string>();
            // Holds the lines that follow item-type tags. Its first value supplies strKey for each
            // hand-off.
            Dictionary<string, string> Prev_Def_Mapping2 = new Dictionary<string, string>();

            Dictionary<string, string> Recipe_Def_Mapping1 = new Dictionary<string, string>();
            Dictionary<string, string> Recipe_Def_Mapping2 = new Dictionary<string, string>();

            // Attribute blocks: Mapping1 holds one joined row per block, and Mapping2 holds one
            // entry per distinct name+type pair.
            Dictionary<string, string> Prev_and_Recipe_Def_Mapping1 = new Dictionary<string, string>();
            Dictionary<string, string> Prev_and_Recipe_Def_Mapping2 = new Dictionary<string, string>();

            // Maps a StringDecoder prefix plus attribute name and type to that attribute's
            // position among the distinct attributes.
            Dictionary<string, int> Def_Mapping7_temp = new Dictionary<string, int>();

            string strHeaderFrame;
            // 디파인과 구분을 위한 헤더 파일
            string strDefinition;
            string strPrevious;
            string strItemType;

            // An empty file leaves header_flag at 0 and skips the end-of-file hand-off, since
            // Prev_Def_Mapping2 stays empty.
            if (null != (strHeaderFrame = sr.ReadLine()))
            {
                // 헤더 읽기
                strDefinition = strHeaderFrame;
                strHeaderFrame = sr.ReadLine();  // 공백만큼 읽기
                strHeaderFrame = sr.ReadLine();  // 공백만큼 읽기
                strPrevious = strHeaderFrame;
                strHeaderFrame = sr.ReadLine();  // 공백만큼 읽기
                strHeaderFrame = sr.ReadLine();  // 공백만큼 읽기
                strItemType = strHeaderFrame;
                strHeaderFrame = sr.ReadLine();  // 공백만큼 읽기
                strHeaderFrame = sr.ReadLine();  // 공백만큼 읽기
                strHeaderFrame = sr.ReadLine();  // 공백만큼 읽기
                strHeaderFrame = sr.ReadLine();  // 공백만큼 읽기
                sr.ReadLine();        // 공백만큼 읽기
                // 처음으로 돌아감
                sr.BaseStream.Seek(0, SeekOrigin.Begin);
                // Discards the reader's buffer so that reading restarts at the rewound position.
                sr.DiscardBufferedData();
                sr.ReadLine(); //Header

                // 나눠진 Definition의 집합
                Prev_Def = strPrevious.Substring(2).Split(',');
                // Both column lists drop two leading characters, then split on commas.
                Rcp_Def = strItemType.Substring(2).Split(',');
                // Continues until Peek reports end of stream.
                while (sr.Peek() >= 0)
                {
                    //
                    //-->
                    // 한 줄씩 읽기
                    //
                    //-->
                    strHeaderFrame = sr.ReadLine();

                    // [TITLE] 파일 헤더 테그가 존재한다면
                    if (strHeaderFrame.StartsWith(strDefinition))
                    {
                        // The value must parse as an integer. Later checks in this iteration see
                        // this value line.
                        strHeaderFrame = sr.ReadLine();

                        // 문자열을 숫자로 변환함
                        header_flag = int.Parse(strHeaderFrame);
                    }

                    // Dictionary의 Key와 mapping할 리스트를 만든다.
                    // Prev
                    if (strHeaderFrame.StartsWith(strPrevious))
                    {
                        // A hand-off happens only when a group already has both previous-tag and
                        // item-type lines. The first previous tag in the file therefore only
                        // starts collecting.
                        if (Prev_Def_Mapping1.Count > 0 && Prev_Def_Mapping2.Count > 0)
                        {
                            // 파일에서 맨 처음 것(Definition)
                            string strTemp13 = Prev_Def_Mapping2.Values.First();

                            if (strTemp13.Split(',').Length > 0)
                            {
                                string strTemp1 = Prev_Def_Mapping2.Values.First();
                                // 앞부분만 가져온다.
                                strKey = strTemp1.Split(',')[0];

                                // Each working dictionary goes to Def_Mapping with its target and
                                // the same strKey, always with true.
                                Def_Mapping(ref Def_Mapping1, ref Prev_Def_Mapping1, strKey, true);
                                Def_Mapping(ref Def_Mapping2, ref Prev_Def_Mapping2, strKey, true);
                                Def_Mapping(ref Def_Mapping3, ref Recipe_Def_Mapping1, strKey, true);
                                Def_Mapping(ref Def_Mapping4, ref Recipe_Def_Mapping2, strKey, true);
                                Def_Mapping(ref Def_Mapping5, ref Prev_and_Recipe_Def_Mapping1, strKey, true);
                                Def_Mapping(ref Def_Mapping6, ref Prev_and_Recipe_Def_Mapping2, strKey, true);
                                Def_Mapping(ref Def_Mapping7, ref Def_Mapping7_temp, strKey, true);
                            }
                        }
                        // The line after the tag is added only after any hand-off, so it belongs
                        // to the new group.
                        strHeaderFrame = sr.ReadLine();
                        // Stores it under the StringDecoder prefix plus a counter that keeps
                        // rising across groups.
                        Prev_Def_Mapping1.Add((string)StringDecoder.DecodeText2110Len8() + prev_Def_Map_1_Key, strHeaderFrame);
                        prev_Def_Map_1_Key++;
                    }

                    // Itemtype
                    if (strHeaderFrame.StartsWith(strItemType))
                    {
                        strHeaderFrame = sr.ReadLine();
                        // Item-type lines use their own prefix and counter.
                        Prev_Def_Mapping2.Add((string)StringDecoder.DecodeText2032Len12() + prev_Def_Map_2_Key, strHeaderFrame);
                        prev_Def_Map_2_Key++;
                    }

                    // Same definition parsing as ParseRecords. A marker line with two fields
                    // stores a constant, and any other count reads an item line.
                    if (strHeaderFrame.StartsWith((string)StringDecoder.DecodeText1580Len20()))
                    {
                        string[] strarypath = strHeaderFrame.Split(',');

                        // Stores the StringDecoder constant without reading another line.
                        if (strarypath.Length == 2)
                        {
                            strHeaderFrame = (string)StringDecoder.DecodeText282Len2();
                            Recipe_Def_Mapping1.Add((string)StringDecoder.DecodeText1786Len14() + rcp_Def_Map_3_Key, strHeaderFrame);
                            rcp_Def_Map_3_Key++;
                        }
                        else
                        {
                            // The next line is count,group,type,value,qtype,qvalue,..., with every
                            // field ending in a comma.
                            strHeaderFrame = sr.ReadLine();
                            string tempStr;
                            string strFirst = null;
                            string strRest = null;

                            // Definition 개수 가져옴
                            tempStr = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                            // After the count is removed, the remaining text starts at the first
                            // item.
                            strHeaderFrame = strHeaderFrame.Substring(tempStr.Length + 1);

                            // The count is parsed on each pass. A bad count or missing commas make
                            // int.Parse or Substring throw.
                            for (int k = 0; k < int.Parse(tempStr); k++)
                            {
                                string strActGroup; // activityGroup
                                string strActType;  // activityType
                                string strValue;    // Value
                                string strQType;    // Qtype
                                string strQValue;   // Qvalue
                                string strLength;

                                // 1개의 Definition 정보찾기.
                                strActGroup = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                                strHeaderFrame = strHeaderFrame.Substring(strActGroup.Length + 1);

                                strActType = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                                strHeaderFrame = strHeaderFrame.Substring(strActType.Length + 1);

                                strValue = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                                strHeaderFrame = strHeaderFrame.Substring(strValue.Length + 1);

                                strQType = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                                strHeaderFrame = strHeaderFrame.Substring(strQType.Length + 1);

                                // This qtype marks a length-prefixed value, such as "3 x,y,rest",
                                // which gives the value "x,y" and leaves "rest".
                                if (strQType == (string)StringDecoder.DecodeText1704Len12())
                                {
                                    // "길이 값" 형태: 앞의 길이만큼 값을 자른다
                                    strLength = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(' '));
                                    strHeaderFrame = strHeaderFrame.Substring(strLength.Length + 1);

                                    // Takes exactly the given number of characters, so a length
                                    // beyond the text throws.
                                    strQValue = strHeaderFrame.Substring(0, int.Parse(strLength));
                                    strHeaderFrame = strHeaderFrame.Substring(strQValue.Length + 1);
                                }
                                else
                                {
                                    strQValue = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                                    strHeaderFrame = strHeaderFrame.Substring(strQValue.Length + 1);
                                }

                                if (k == 0)
                                {
                                    // The first item follows the count, and later items collect in
                                    // strRest. With a count of 0 both stay null, and "" is stored.
                                    strFirst = tempStr +
                                    (string)StringDecoder.DecodeText808Len2() + strActGroup +
                                    (string)StringDecoder.DecodeText808Len2() + strActType +
                                    (string)StringDecoder.DecodeText808Len2() + strValue +
                                    (string)StringDecoder.DecodeText808Len2() + strQType +
                                    (string)StringDecoder.DecodeText808Len2() + strQValue;
                                }
                                else
                                {
                                    strRest = strRest +
                                    (string)StringDecoder.DecodeText808Len2() + strActGroup +
                                    (string)StringDecoder.DecodeText808Len2() + strActType +
                                    (string)StringDecoder.DecodeText808Len2() + strValue +
                                    (string)StringDecoder.DecodeText808Len2() + strQType +
                                    (string)StringDecoder.DecodeText808Len2() + strQValue;
                                }

                                // The first occurrence of a group+type pair wins, across the whole
                                // file.
                                if (!Recipe_Def_Mapping2.ContainsKey(strActGroup + strActType))
                                {
                                    Recipe_Def_Mapping2.Add(strActGroup + strActType,
                                    strActGroup +
                                    (string)StringDecoder.DecodeText808Len2() + strActType +
                                    (string)StringDecoder.DecodeText808Len2() + strValue +
                                    (string)StringDecoder.DecodeText808Len2() + strQType +
                                    (string)StringDecoder.DecodeText808Len2() + strQValue);
                                }
                            }

                            // Stores one joined row per definition block under a prefix plus a
                            // counter.
                            Recipe_Def_Mapping1.Add((string)StringDecoder.DecodeText1786Len14() + rcp_Def_Map_3_Key, strFirst + strRest);
                            rcp_Def_Map_3_Key++;
                        }
                    }

                    // 속성 항목
                    if (strHeaderFrame.StartsWith((string)StringDecoder.DecodeText1184Len14()))
                    {
                        // The line after the attribute marker is count,name,type,value,..., with
                        // each field ending in a comma.
                        strHeaderFrame = sr.ReadLine();
                        string tempStr1 = null;
                        string tempStr2 = null;

                        // 속성 개수
                        string tempStr = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                        // Cuts off the count so that parsing starts at the first attribute's name.
                        strHeaderFrame = strHeaderFrame.Substring(tempStr.Length + 1);

                        // Each attribute has three fields instead of five; the value rule for
                        // length-prefixed types is the same.
                        for (int loc = 0; loc < int.Parse(tempStr); loc++)
                        {
                            string attribute_name;
                            string attribute_type;
                            string attribute_value;
                            string attribute_length;

                            // 속성 이름
                            attribute_name = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                            strHeaderFrame = strHeaderFrame.Substring(attribute_name.Length + 1);

                            // 속성 형식
                            attribute_type = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                            strHeaderFrame = strHeaderFrame.Substring(attribute_type.Length + 1);

                            // The same type constant as for definitions switches to "length value"
                            // parsing.
                            if (attribute_type == (string)StringDecoder.DecodeText1704Len12())
                            {
                                // "길이 값" 형태: 앞의 길이만큼 값을 자른다
                                attribute_length = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(' '));
                                strHeaderFrame = strHeaderFrame.Substring(attribute_length.Length + 1);

                                // For example, "4 a,bc,next" gives the value "a,bc", and one
                                // separator is skipped, leaving "next".
                                attribute_value = strHeaderFrame.Substring(0, int.Parse(attribute_length));
                                strHeaderFrame = strHeaderFrame.Substring(attribute_value.Length + 1);
                            }
                            else
                            {
                                attribute_value = strHeaderFrame.Substring(0, strHeaderFrame.IndexOf(','));
                                strHeaderFrame = strHeaderFrame.Substring(attribute_value.Length + 1);
                            }

                            // Joins count and first attribute, then appends later attributes with
                            // the separator.
                            if (loc == 0)
                            {
                                tempStr1 = tempStr +
                                 (string)StringDecoder.DecodeText808Len2() + attribute_name +
                                 (string)StringDecoder.DecodeText808Len2() + attribute_type +
                                 (string)StringDecoder.DecodeText808Len2() + attribute_value;
                            }
                            else
                            {
                                // 다음 속성
                                tempStr2 = tempStr2 +
                                 (string)StringDecoder.DecodeText808Len2() + attribute_name +
                                 (string)StringDecoder.DecodeText808Len2() + attribute_type +
                                 (string)StringDecoder.DecodeText808Len2() + attribute_value;
                            }

                            // Only new name+type pairs are recorded, so Def_Mapping7_temp receives
                            // one index per distinct attribute.
                            if (!Prev_and_Recipe_Def_Mapping2.ContainsKey(attribute_name + attribute_type))
                            {
                                Prev_and_Recipe_Def_Mapping2.Add(attribute_name + attribute_type,
                                 attribute_name +
                                 (string)StringDecoder.DecodeText808Len2() + attribute_type +
                                 (string)StringDecoder.DecodeText808Len2() + attribute_value);
                                // Count - 1 is the 0-based position of the entry just added. The
                                // first distinct attribute gets 0 and the second gets 1.
                                Def_Mapping7_temp.Add((string)StringDecoder.DecodeText1536Len12() + attribute_name + attribute_type, Prev_and_Recipe_Def_Mapping2.Count - 1);
                            }
                        }

                        // Stores the joined attribute row under a prefix plus a counter. With a
                        // count of 0, "" is stored.
                        Prev_and_Recipe_Def_Mapping1.Add((string)StringDecoder.DecodeText928Len18() + rcp_Def_Map_5_Key, tempStr1 + tempStr2);
                        rcp_Def_Map_5_Key++;
                    }
                }
            }

            // Hands off the last group, which no later previous tag would trigger. Only
            // Prev_Def_Mapping2 is checked here.
            if (Prev_Def_Mapping2.Count > 0)
            {
                string strTemp14 = Prev_Def_Mapping2.Values.First();

                if (strTemp14.Split(',').Length > 0)
                {
                    // 파일에서 맨 처음 것(Definition)
                    string strTemp1 = Prev_Def_Mapping2.Values.First();
                    // 앞부분만 가져온다.
                    strKey = strTemp1.Split(',')[0];

                    // Same seven Def_Mapping calls as the in-loop hand-off, with the last group's
                    // key.
                    Def_Mapping(ref Def_Mapping1, ref Prev_Def_Mapping1, strKey, true);
                    Def_Mapping(ref Def_Mapping2, ref Prev_Def_Mapping2, strKey, true);
                    Def_Mapping(ref Def_Mapping3, ref Recipe_Def_Mapping1, strKey, true);
                    Def_Mapping(ref Def_Mapping4, ref Recipe_Def_Mapping2, strKey, true);
                    Def_Mapping(ref Def_Mapping5, ref Prev_and_Recipe_Def_Mapping1, strKey, true);
                    Def_Mapping(ref Def_Mapping6, ref Prev_and_Recipe_Def_Mapping2, strKey, true);
                    Def_Mapping(ref Def_Mapping7, ref Def_Mapping7_temp, strKey, true);
                }
            }

            // 마지막으로 닫기
            sr.Close();
        }

        /// <summary>
        /// Returns the inner table stored under the key itself, so changes to it show up in
        /// Def_Mapping_Dic. A missing key yields a new, unstored empty table, and a null key makes
        /// ContainsKey throw.
        /// </summary>
        private static Dictionary<string, string> GetTable(Dictionary<string, Dictionary<string, string>> Def_Mapping_Dic, string strTemp14)
        {
            Dictionary<string, string> temp = new Dictionary<string, string>();

            if (Def_Mapping_Dic.ContainsKey(strTemp14))
            {
                // Assigns the stored reference itself, not a copy.
                temp = Def_Mapping_Dic[strTemp14];
            }

            return temp;
        }

        /// <summary>
        /// Same lookup for tables of integer values, such as the attribute position map.
        /// </summary>
        private static Dictionary<string, int> GetTable(Dictionary<string, Dictionary<string, int>> Def_Mapping_Dic, string strTemp14)
        {
            Dictionary<string, int> temp = new Dictionary<string, int>();

            if (Def_Mapping_Dic.ContainsKey(strTemp14))
            {
                temp = Def_Mapping_Dic[strTemp14];
            }

            return temp;
        }
        #endregion
    }
}
