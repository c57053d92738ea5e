/*
 * Provides a drawing-program colour index table, finds or creates Revit text types from a style
 * string, deletes stamp and stamp legend elements, and forwards a group's stamp insert point. Both
 * GetTextNoteTypeByParameters overloads parse a "|||"-separated string and convert the colour
 * index through GetSystemColorFromAutoCADColor and then GetRevitTextColorFromSystemColor. Each
 * looks for an existing type whose name equals the string with "|||" turned into "#". If none
 * matches, it duplicates a type and sets its font, style, colour and size. These methods duplicate
 * elements, set parameters and delete elements, so callers must run them inside an open Revit
 * transaction.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using Autodesk.Revit;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using System.Xml.Serialization;
using System.Net.Sockets;
using Autodesk.Revit.Attributes;
using log4net;
using Autodesk.Revit.DB.IFC;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Builds a new table from drawing-program colour index (0 to 255) to an RGB triple on
        /// every call, so callers may change the returned dictionary freely. Dictionary.Add throws
        /// on a repeated key, so every key must stay distinct from every other key.
        /// </summary>
        public static Dictionary<int, Triple> GetAcadColorDict()
        {
            Dictionary<int, Triple> dict = new Dictionary<int, Triple>();
            // Keys 10 to 249 come in blocks of ten. In each block, the even keys hold one hue at
            // falling brightness 255, 189, 129, 104, 79, and each odd key holds a paler mix of the
            // even key before it. For example, 10 is (255,0,0), 11 is (255,170,170) and 12 is
            // (189,0,0). Values may repeat across keys, as 1 and 10 both give pure red; only the
            // keys must differ.
            dict.Add(0, new Triple(0, 0, 0));
            dict.Add(1, new Triple(255, 0, 0));
            dict.Add(2, new Triple(255, 255, 0));
            dict.Add(3, new Triple(0, 255, 0));
            dict.Add(4, new Triple(0, 255, 255));
            dict.Add(5, new Triple(0, 0, 255));
            dict.Add(6, new Triple(255, 0, 255));
            dict.Add(7, new Triple(255, 255, 255));
            dict.Add(8, new Triple(65, 65, 65));
            dict.Add(9, new Triple(128, 128, 128));
            dict.Add(10, new Triple(255, 0, 0));
            dict.Add(11, new Triple(255, 170, 170));
            dict.Add(12, new Triple(189, 0, 0));
            dict.Add(13, new Triple(189, 126, 126));
            dict.Add(14, new Triple(129, 0, 0));
            dict.Add(15, new Triple(129, 86, 86));
            dict.Add(16, new Triple(104, 0, 0));
            dict.Add(17, new Triple(104, 69, 69));
            dict.Add(18, new Triple(79, 0, 0));
            dict.Add(19, new Triple(79, 53, 53));
            dict.Add(20, new Triple(255, 63, 0));
            dict.Add(21, new Triple(255, 191, 170));
            dict.Add(22, new Triple(189, 46, 0));
            dict.Add(23, new Triple(189, 141, 126));
            dict.Add(24, new Triple(129, 31, 0));
            dict.Add(25, new Triple(129, 96, 86));
            dict.Add(26, new Triple(104, 25, 0));
            dict.Add(27, new Triple(104, 78, 69));
            dict.Add(28, new Triple(79, 19, 0));
            dict.Add(29, new Triple(79, 59, 53));
            dict.Add(30, new Triple(255, 127, 0));
            dict.Add(31, new Triple(255, 212, 170));
            dict.Add(32, new Triple(189, 94, 0));
            dict.Add(33, new Triple(189, 157, 126));
            dict.Add(34, new Triple(129, 64, 0));
            dict.Add(35, new Triple(129, 107, 86));
            dict.Add(36, new Triple(104, 52, 0));
            dict.Add(37, new Triple(104, 86, 69));
            dict.Add(38, new Triple(79, 39, 0));
            dict.Add(39, new Triple(79, 66, 53));
            dict.Add(40, new Triple(255, 191, 0));
            dict.Add(41, new Triple(255, 234, 170));
            dict.Add(42, new Triple(189, 141, 0));
            dict.Add(43, new Triple(189, 173, 126));
            dict.Add(44, new Triple(129, 96, 0));
            dict.Add(45, new Triple(129, 118, 86));
            dict.Add(46, new Triple(104, 78, 0));
            dict.Add(47, new Triple(104, 95, 69));
            dict.Add(48, new Triple(79, 59, 0));
            dict.Add(49, new Triple(79, 73, 53));
            dict.Add(50, new Triple(255, 255, 0));
            dict.Add(51, new Triple(255, 255, 170));
            dict.Add(52, new Triple(189, 189, 0));
            dict.Add(53, new Triple(189, 189, 126));
            dict.Add(54, new Triple(129, 129, 0));
            dict.Add(55, new Triple(129, 129, 86));
            dict.Add(56, new Triple(104, 104, 0));
            dict.Add(57, new Triple(104, 104, 69));
            dict.Add(58, new Triple(79, 79, 0));
            dict.Add(59, new Triple(79, 79, 53));
            dict.Add(60, new Triple(191, 255, 0));
            dict.Add(61, new Triple(234, 255, 170));
            dict.Add(62, new Triple(141, 189, 0));
            dict.Add(63, new Triple(173, 189, 126));
            dict.Add(64, new Triple(96, 129, 0));
            dict.Add(65, new Triple(118, 129, 86));
            dict.Add(66, new Triple(78, 104, 0));
            dict.Add(67, new Triple(95, 104, 69));
            dict.Add(68, new Triple(59, 79, 0));
            dict.Add(69, new Triple(73, 79, 53));
            dict.Add(70, new Triple(127, 255, 0));
            dict.Add(71, new Triple(212, 255, 170));
            dict.Add(72, new Triple(94, 189, 0));
            dict.Add(73, new Triple(157, 189, 126));
            dict.Add(74, new Triple(64, 129, 0));
            dict.Add(75, new Triple(107, 129, 86));
            dict.Add(76, new Triple(52, 104, 0));
            dict.Add(77, new Triple(86, 104, 69));
            dict.Add(78, new Triple(39, 79, 0));
            dict.Add(79, new Triple(66, 79, 53));
            dict.Add(80, new Triple(63, 255, 0));
            dict.Add(81, new Triple(191, 255, 170));
            dict.Add(82, new Triple(46, 189, 0));
            dict.Add(83, new Triple(141, 189, 126));
            dict.Add(84, new Triple(31, 129, 0));
            dict.Add(85, new Triple(96, 129, 86));
            dict.Add(86, new Triple(25, 104, 0));
            dict.Add(87, new Triple(78, 104, 69));
            dict.Add(88, new Triple(19, 79, 0));
            dict.Add(89, new Triple(59, 79, 53));
            dict.Add(90, new Triple(0, 255, 0));
            dict.Add(91, new Triple(170, 255, 170));
            dict.Add(92, new Triple(0, 189, 0));
            dict.Add(93, new Triple(126, 189, 126));
            dict.Add(94, new Triple(0, 129, 0));
            dict.Add(95, new Triple(86, 129, 86));
            dict.Add(96, new Triple(0, 104, 0));
            dict.Add(97, new Triple(69, 104, 69));
            dict.Add(98, new Triple(0, 79, 0));
            dict.Add(99, new Triple(53, 79, 53));
            dict.Add(100, new Triple(0, 255, 63));
            dict.Add(101, new Triple(170, 255, 191));
            dict.Add(102, new Triple(0, 189, 46));
            dict.Add(103, new Triple(126, 189, 141));
            dict.Add(104, new Triple(0, 129, 31));
            dict.Add(105, new Triple(86, 129, 96));
            dict.Add(106, new Triple(0, 104, 25));
            dict.Add(107, new Triple(69, 104, 78));
            dict.Add(108, new Triple(0, 79, 19));
            dict.Add(109, new Triple(53, 79, 59));
            dict.Add(110, new Triple(0, 255, 127));
            dict.Add(111, new Triple(170, 255, 212));
            dict.Add(112, new Triple(0, 189, 94));
            dict.Add(113, new Triple(126, 189, 157));
            dict.Add(114, new Triple(0, 129, 64));
            dict.Add(115, new Triple(86, 129, 107));
            dict.Add(116, new Triple(0, 104, 52));
            dict.Add(117, new Triple(69, 104, 86));
            dict.Add(118, new Triple(0, 79, 39));
            dict.Add(119, new Triple(53, 79, 66));
            dict.Add(120, new Triple(0, 255, 191));
            dict.Add(121, new Triple(170, 255, 234));
            dict.Add(122, new Triple(0, 189, 141));
            dict.Add(123, new Triple(126, 189, 173));
            dict.Add(124, new Triple(0, 129, 96));
            dict.Add(125, new Triple(86, 129, 118));
            dict.Add(126, new Triple(0, 104, 78));
            dict.Add(127, new Triple(69, 104, 95));
            dict.Add(128, new Triple(0, 79, 59));
            dict.Add(129, new Triple(53, 79, 73));
            dict.Add(130, new Triple(0, 255, 255));
            dict.Add(131, new Triple(170, 255, 255));
            dict.Add(132, new Triple(0, 189, 189));
            dict.Add(133, new Triple(126, 189, 189));
            dict.Add(134, new Triple(0, 129, 129));
            dict.Add(135, new Triple(86, 129, 129));
            dict.Add(136, new Triple(0, 104, 104));
            dict.Add(137, new Triple(69, 104, 104));
            dict.Add(138, new Triple(0, 79, 79));
            dict.Add(139, new Triple(53, 79, 79));
            dict.Add(140, new Triple(0, 191, 255));
            dict.Add(141, new Triple(170, 234, 255));
            dict.Add(142, new Triple(0, 141, 189));
            dict.Add(143, new Triple(126, 173, 189));
            dict.Add(144, new Triple(0, 96, 129));
            dict.Add(145, new Triple(86, 118, 129));
            dict.Add(146, new Triple(0, 78, 104));
            dict.Add(147, new Triple(69, 95, 104));
            dict.Add(148, new Triple(0, 59, 79));
            dict.Add(149, new Triple(53, 73, 79));
            dict.Add(150, new Triple(0, 127, 255));
            dict.Add(151, new Triple(170, 212, 255));
            dict.Add(152, new Triple(0, 94, 189));
            dict.Add(153, new Triple(126, 157, 189));
            dict.Add(154, new Triple(0, 64, 129));
            dict.Add(155, new Triple(86, 107, 129));
            dict.Add(156, new Triple(0, 52, 104));
            dict.Add(157, new Triple(69, 86, 104));
            dict.Add(158, new Triple(0, 39, 79));
            dict.Add(159, new Triple(53, 66, 79));
            dict.Add(160, new Triple(0, 63, 255));
            dict.Add(161, new Triple(170, 191, 255));
            dict.Add(162, new Triple(0, 46, 189));
            dict.Add(163, new Triple(126, 141, 189));
            dict.Add(164, new Triple(0, 31, 129));
            dict.Add(165, new Triple(86, 96, 129));
            dict.Add(166, new Triple(0, 25, 104));
            dict.Add(167, new Triple(69, 78, 104));
            dict.Add(168, new Triple(0, 19, 79));
            dict.Add(169, new Triple(53, 59, 79));
            dict.Add(170, new Triple(0, 0, 255));
            dict.Add(171, new Triple(170, 170, 255));
            dict.Add(172, new Triple(0, 0, 189));
            dict.Add(173, new Triple(126, 126, 189));
            dict.Add(174, new Triple(0, 0, 129));
            dict.Add(175, new Triple(86, 86, 129));
            dict.Add(176, new Triple(0, 0, 104));
            dict.Add(177, new Triple(69, 69, 104));
            dict.Add(178, new Triple(0, 0, 79));
            dict.Add(179, new Triple(53, 53, 79));
            dict.Add(180, new Triple(63, 0, 255));
            dict.Add(181, new Triple(191, 170, 255));
            dict.Add(182, new Triple(46, 0, 189));
            dict.Add(183, new Triple(141, 126, 189));
            dict.Add(184, new Triple(31, 0, 129));
            dict.Add(185, new Triple(96, 86, 129));
            dict.Add(186, new Triple(25, 0, 104));
            dict.Add(187, new Triple(78, 69, 104));
            dict.Add(188, new Triple(19, 0, 79));
            dict.Add(189, new Triple(59, 53, 79));
            dict.Add(190, new Triple(127, 0, 255));
            dict.Add(191, new Triple(212, 170, 255));
            dict.Add(192, new Triple(94, 0, 189));
            dict.Add(193, new Triple(157, 126, 189));
            dict.Add(194, new Triple(64, 0, 129));
            dict.Add(195, new Triple(107, 86, 129));
            dict.Add(196, new Triple(52, 0, 104));
            dict.Add(197, new Triple(86, 69, 104));
            dict.Add(198, new Triple(39, 0, 79));
            dict.Add(199, new Triple(66, 53, 79));
            dict.Add(200, new Triple(191, 0, 255));
            dict.Add(201, new Triple(234, 170, 255));
            dict.Add(202, new Triple(141, 0, 189));
            dict.Add(203, new Triple(173, 126, 189));
            dict.Add(204, new Triple(96, 0, 129));
            dict.Add(205, new Triple(118, 86, 129));
            dict.Add(206, new Triple(78, 0, 104));
            dict.Add(207, new Triple(95, 69, 104));
            dict.Add(208, new Triple(59, 0, 79));
            dict.Add(209, new Triple(73, 53, 79));
            dict.Add(210, new Triple(255, 0, 255));
            dict.Add(211, new Triple(255, 170, 255));
            dict.Add(212, new Triple(189, 0, 189));
            dict.Add(213, new Triple(189, 126, 189));
            dict.Add(214, new Triple(129, 0, 129));
            dict.Add(215, new Triple(129, 86, 129));
            dict.Add(216, new Triple(104, 0, 104));
            dict.Add(217, new Triple(104, 69, 104));
            dict.Add(218, new Triple(79, 0, 79));
            dict.Add(219, new Triple(79, 53, 79));
            dict.Add(220, new Triple(255, 0, 191));
            dict.Add(221, new Triple(255, 170, 234));
            dict.Add(222, new Triple(189, 0, 141));
            dict.Add(223, new Triple(189, 126, 173));
            dict.Add(224, new Triple(129, 0, 96));
            dict.Add(225, new Triple(129, 86, 118));
            dict.Add(226, new Triple(104, 0, 78));
            dict.Add(227, new Triple(104, 69, 95));
            dict.Add(228, new Triple(79, 0, 59));
            dict.Add(229, new Triple(79, 53, 73));
            dict.Add(230, new Triple(255, 0, 127));
            dict.Add(231, new Triple(255, 170, 212));
            dict.Add(232, new Triple(189, 0, 94));
            dict.Add(233, new Triple(189, 126, 157));
            dict.Add(234, new Triple(129, 0, 64));
            dict.Add(235, new Triple(129, 86, 107));
            dict.Add(236, new Triple(104, 0, 52));
            dict.Add(237, new Triple(104, 69, 86));
            dict.Add(238, new Triple(79, 0, 39));
            dict.Add(239, new Triple(79, 53, 66));
            dict.Add(240, new Triple(255, 0, 63));
            dict.Add(241, new Triple(255, 170, 191));
            dict.Add(242, new Triple(189, 0, 46));
            dict.Add(243, new Triple(189, 126, 141));
            dict.Add(244, new Triple(129, 0, 31));
            dict.Add(245, new Triple(129, 86, 96));
            dict.Add(246, new Triple(104, 0, 25));
            dict.Add(247, new Triple(104, 69, 78));
            dict.Add(248, new Triple(79, 0, 19));
            dict.Add(249, new Triple(79, 53, 59));
            // Keys 250 to 255 form a grey ramp from (51,51,51) up to white, so 255 gives the same
            // triple as key 7.
            dict.Add(250, new Triple(51, 51, 51));
            dict.Add(251, new Triple(80, 80, 80));
            dict.Add(252, new Triple(105, 105, 105));
            dict.Add(253, new Triple(130, 130, 130));
            dict.Add(254, new Triple(190, 190, 190));
            dict.Add(255, new Triple(255, 255, 255));
            return dict;
        }

        /// <summary>
        /// Returns a type from allTypes whose name matches the style string, or else a duplicate of
        /// the first entry restyled from the string. It returns null when allTypes is empty or when
        /// the duplicate is not a TextNoteType. The list is only read, never reassigned or
        /// extended, so a type created here is not added to it.
        /// </summary>
        public static TextNoteType GetTextNoteTypeByParameters(UIApplication app, Document doc, ref List<TextNoteType> allTypes, string paramString)
        {
            // These defaults apply whenever the string yields fewer than six fields: Arial, size
            // 10, no bold, italic or underline, and colour index 1.
            string[] delimiters = { "|||" };
            string fontFace = "Arial";
            int fontSize = 10;
            bool bold = false;
            bool italic = false;
            bool underline = false;
            int revitTextColor = 0;
            int colorAci = 1;

            // Empty pieces between delimiters are dropped. In "Arial||||||0|||0|||1|||10", the
            // bold field is missing, so every later field shifts left by one and only five remain.
            string[] list = paramString.Split(delimiters, StringSplitOptions.RemoveEmptyEntries);
            // At least six fields are needed, and then all six are read by position: font, bold,
            // italic, underline, colour index, size. Any fields after the sixth are ignored. With
            // five or fewer fields, all defaults stay.
            if(list.Length > 5)
            {
                fontFace = list[0];
                // Only the exact text "1" turns a flag on. Values such as "true" or "01" leave it
                // off.
                bold = (list[1] == "1");
                italic = (list[2] == "1");
                underline = (list[3] == "1");
                // Convert.ToInt32 throws FormatException for non-numeric text and
                // OverflowException for values outside the int range, so a bad colour or size
                // field aborts the whole call.
                colorAci = System.Convert.ToInt32(list[4]);
                fontSize = System.Convert.ToInt32(list[5]);
            }

            int ibold = 0;
            if (bold)
                ibold = 1;
            int iitalic = 0;
            if (italic)
                iitalic = 1;
            int iunderline = 0;
            if (underline)
                iunderline = 1;

            // The colour index goes to a System.Drawing.Color first, and that colour is then
            // packed into the integer Revit stores in TEXT_COLOR. The packed value is what the new
            // type receives.
            System.Drawing.Color sysColor = GetSystemColorFromAutoCADColor(colorAci);
            revitTextColor = GetRevitTextColorFromSystemColor(sysColor);

            List<String> usedNames = new List<String>();
            // The type name is the raw parameter string with each "|||" replaced by "#". For
            // example, "Arial|||1|||0|||0|||7|||25" becomes "Arial#1#0#0#7#25". When the string
            // falls back to defaults, the name still comes from the raw string, not from the
            // defaults.
            string name = paramString.Replace(delimiters[0], "#");
            // Here type is a TextNoteType, so the TextNoteType overload of Matches is chosen. The
            // first type that matches is returned, so list order decides between equal names.
            foreach (TextNoteType type in allTypes)
            {
                if (Matches(type, name, fontSize, bold, italic, underline, sysColor))
                {
                    // Even an existing type is changed on the way out: its text box visibility is
                    // written as 0. This is a document change, so the transaction is needed on
                    // this path too.
                    GetParameterByName(type, BuiltInParameter.TEXT_BOX_VISIBILITY).Set(0);
                    return type;
                }
                usedNames.Add(type.Name);
            }

            // This loop never gets past its first pass. Either the duplicate is returned or the
            // break exits, so only allTypes[0] is ever used as the template, and its other
            // settings carry over to the copy.
            foreach (TextNoteType type in allTypes)
            {
                Element dupType = type.Duplicate(name);

                if (dupType is TextNoteType)
                {
                    TextNoteType newType = dupType as TextNoteType;

                    // Unlike LINE_COLOR below, these parameter lookups are not checked against
                    // null before Set is called on them.
                    GetParameterByName(newType, BuiltInParameter.TEXT_FONT).Set(fontFace);
                    GetParameterByName(newType, BuiltInParameter.TEXT_STYLE_BOLD).Set(ibold);
                    GetParameterByName(newType, BuiltInParameter.TEXT_STYLE_ITALIC).Set(iitalic);
                    GetParameterByName(newType, BuiltInParameter.TEXT_STYLE_UNDERLINE).Set(iunderline);
                    GetParameterByName(newType, BuiltInParameter.TEXT_COLOR).Set(revitTextColor);
                    // The integer size is divided by 3048.0 in floating point. A size field of 25
                    // becomes 25 / 3048.0 ≈ 0.0082, and the default 10 becomes ≈ 0.0033.
                    GetParameterByName(newType, BuiltInParameter.TEXT_SIZE).Set(fontSize / 3048.0);
                    GetParameterByName(newType, BuiltInParameter.TEXT_BOX_VISIBILITY).Set(0);

                    // Only this lookup is checked against null, so the new type is still returned
                    // even when the lookup yields nothing.
                    Parameter param = GetParameterByName(newType, BuiltInParameter.LINE_COLOR);
                    if (param != null)
                    {
                        param.Set(0);
                    }

                    return newType;
                }
                break; 
            }

            // Reached when allTypes is empty or when the first duplicate is not a TextNoteType.
            // Callers must handle a null result.
            return null;

        }



        /// <summary>
        /// Reports a match purely by name: the type's name and fontName are upper-cased and
        /// compared for equality. The parameter values read below, and the size, style and colour
        /// arguments, do not affect the result.
        /// </summary>
        public static bool Matches(TextNoteType tnt, string fontName, int fontSize, bool bold, bool italic, bool underline, System.Drawing.Color sysColor)
        {
            int revitColor = GetRevitTextColorFromSystemColor(sysColor);
            int ibold = 0;
            if (bold)
                ibold = 1;
            int iitalic = 0;
            if (italic)
                iitalic = 1;
            int iunderline = 0;
            if (underline)
                iunderline = 1;

            string fontFamily = GetParameterByName(tnt, BuiltInParameter.TEXT_FONT).AsString();
            int size = GetParameterByName(tnt, BuiltInParameter.TEXT_SIZE).AsInteger();
            int rev_bold = GetParameterByName(tnt, BuiltInParameter.TEXT_STYLE_BOLD).AsInteger();
            int rev_italic = GetParameterByName(tnt, BuiltInParameter.TEXT_STYLE_ITALIC).AsInteger();
            int rev_underline = GetParameterByName(tnt, BuiltInParameter.TEXT_STYLE_UNDERLINE).AsInteger();
            int rev_color = GetParameterByName(tnt, BuiltInParameter.TEXT_COLOR).AsInteger();
            // Because of the upper-casing, "arial#1#0#0#7#25" matches a type named
            // "Arial#1#0#0#7#25".
            if (tnt.Name.ToUpper() == fontName.ToUpper()) return true;
            return false;
        }

        /// <summary>
        /// Works like the TextNoteType overload, but over TextElementType and skipping every entry
        /// that is a TextNoteType. It returns or duplicates only text element types of some other
        /// kind.
        /// </summary>
        public static TextElementType GetTextNoteTypeByParameters(UIApplication app, Document doc, ref List<TextElementType> allTypes, string paramString)
        {
            string[] delimiters = { "|||" };
            string fontFace = "Arial";
            int fontSize = 10;
            bool bold = false;
            bool italic = false;
            bool underline = false;
            int revitTextColor = 0;
            int colorAci = 1;

            string[] list = paramString.Split(delimiters, StringSplitOptions.RemoveEmptyEntries);
            if (list.Length > 5)
            {
                fontFace = list[0];
                bold = (list[1] == "1");
                italic = (list[2] == "1");
                underline = (list[3] == "1");
                colorAci = System.Convert.ToInt32(list[4]);
                fontSize = System.Convert.ToInt32(list[5]);
            }

            int ibold = 0;
            if (bold)
                ibold = 1;
            int iitalic = 0;
            if (italic)
                iitalic = 1;
            int iunderline = 0;
            if (underline)
                iunderline = 1;

            System.Drawing.Color sysColor = GetSystemColorFromAutoCADColor(colorAci);
            revitTextColor = GetRevitTextColorFromSystemColor(sysColor);

            List<String> usedNames = new List<String>();
            string name = paramString.Replace(delimiters[0], "#");
           
            // Here type is declared TextElementType, so the TextElementType overload of Matches
            // runs. TextNoteType entries are excluded by the check, even when their names match.
            foreach (TextElementType type in allTypes)
            {
                if (!(type is TextNoteType) && Matches(type, name, fontSize, bold, italic, underline, sysColor))
                {
                    GetParameterByName(type, BuiltInParameter.TEXT_BOX_VISIBILITY).Set(0);
                    return type;
                }
                usedNames.Add(type.Name);
            }

            // TextNoteType entries are stepped over before the first duplication. The first
            // non-note entry is then duplicated, and the loop then either returns or breaks. If
            // every entry is a TextNoteType, the loop ends with nothing created.
            foreach (TextElementType type in allTypes)
            {
                if (type is TextNoteType)
                {
                    continue;
                }
                Element dupType = type.Duplicate(name);

                if (dupType is TextElementType)
                {
                    TextElementType newType = dupType as TextElementType;

                    GetParameterByName(newType, BuiltInParameter.TEXT_FONT).Set(fontFace);
                    GetParameterByName(newType, BuiltInParameter.TEXT_STYLE_BOLD).Set(ibold);
                    GetParameterByName(newType, BuiltInParameter.TEXT_STYLE_ITALIC).Set(iitalic);
                    GetParameterByName(newType, BuiltInParameter.TEXT_STYLE_UNDERLINE).Set(iunderline);
                    GetParameterByName(newType, BuiltInParameter.TEXT_COLOR).Set(revitTextColor);
                    // The same size scaling as above applies: a size field of 10 becomes 10 /
                    // 3048.0 ≈ 0.0033.
                    GetParameterByName(newType, BuiltInParameter.TEXT_SIZE).Set(fontSize / 3048.0);
                    GetParameterByName(newType, BuiltInParameter.TEXT_BOX_VISIBILITY).Set(0);

                    Parameter param = GetParameterByName(newType, BuiltInParameter.LINE_COLOR);
                    if (param != null)
                    {
                        param.Set(0);
                    }

                    return newType;
                }
                // Leaves after the first non-note entry whose duplicate is not a TextElementType.
                // No later entry is tried.
                break;
            }

            // Reached when allTypes is empty, holds only TextNoteType entries, or the first
            // eligible duplicate is not a TextElementType.
            return null;
        }



        /// <summary>
        /// The same name-only rule as the TextNoteType overload: a case-insensitive equality test
        /// of the type's name against fontName decides the result.
        /// </summary>
        public static bool Matches(TextElementType tnt, string fontName, int fontSize, bool bold, bool italic, bool underline, System.Drawing.Color sysColor)
        {
            int revitColor = GetRevitTextColorFromSystemColor(sysColor);
            int ibold = 0;
            if (bold)
                ibold = 1;
            int iitalic = 0;
            if (italic)
                iitalic = 1;
            int iunderline = 0;
            if (underline)
                iunderline = 1;

            string fontFamily = GetParameterByName(tnt, BuiltInParameter.TEXT_FONT).AsString();
            int size = GetParameterByName(tnt, BuiltInParameter.TEXT_SIZE).AsInteger();
            int rev_bold = GetParameterByName(tnt, BuiltInParameter.TEXT_STYLE_BOLD).AsInteger();
            int rev_italic = GetParameterByName(tnt, BuiltInParameter.TEXT_STYLE_ITALIC).AsInteger();
            int rev_underline = GetParameterByName(tnt, BuiltInParameter.TEXT_STYLE_UNDERLINE).AsInteger();
            int rev_color = GetParameterByName(tnt, BuiltInParameter.TEXT_COLOR).AsInteger();
            if (tnt.Name.ToUpper() == fontName.ToUpper()) return true;
            return false;
        }

        /// <summary>
        /// Collects the elements that GetThematicElementsByRoleString returns for the stampLegend
        /// role and this view. It then deletes, in one doc.Delete call, only those owned by this
        /// view.
        /// </summary>
        public static void DeleteExistingStampLegends(UIApplication app, Document doc, Autodesk.Revit.DB.View view)
        {
            List<ElementId> deleteableIds = new List<ElementId>();
            List<Element> gInfoElements = GetThematicElementsByRoleString(app, doc, stampLegend, view);
            foreach (Element el in gInfoElements)
            {
                // Ownership is compared by integer id value. An element owned by another view, or
                // tied to no view, is left in place.
                if (el.OwnerViewId != null && el.OwnerViewId.IntegerValue == view.Id.IntegerValue)
                {
                    deleteableIds.Add(el.Id);
                }
            }
            doc.Delete(deleteableIds);
        }

        /// <summary>
        /// Deletes every element that GetThematicElementsByRoleString returns for the stamp role
        /// and this view. Unlike the legend variant, there is no owner-view filter, so whatever the
        /// lookup returns is removed.
        /// </summary>
        public static void DeleteExistingStamps(UIApplication app, Document doc, Autodesk.Revit.DB.View view)
        {
            List<ElementId> deleteableIds = new List<ElementId>();
            List<Element> gInfoElements = GetThematicElementsByRoleString(app, doc, stamp, view);
            foreach (Element el in gInfoElements)
            {
                deleteableIds.Add(el.Id);
            }
            // All ids go to a single Delete call. Any elements that depend on them may be removed
            // along with them.
            doc.Delete(deleteableIds);
        }

        /// <summary>
        /// Delegates to SetGInfoStampPoint and returns its result. The app argument is not read
        /// here.
        /// </summary>
        public static bool SetInsertPointOverride(UIApplication app, Group group, XYZ pickedPoint)
        { 
            return SetGInfoStampPoint(group, pickedPoint);
        }

        /// <summary>
        /// Delegates to GetGInfoStampPoint and returns the point it yields for the group.
        /// </summary>
        public static XYZ GetInsertPointOverride(UIApplication app, Group group)
        { 
            return GetGInfoStampPoint(group);
        }

    }
}
