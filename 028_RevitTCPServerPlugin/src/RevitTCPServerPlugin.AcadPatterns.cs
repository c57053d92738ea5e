/*
 * Supplies a complete hatch-pattern definition file as an in-memory list of text lines. The file
 * uses a line-based format: ';;' starts a comment, '*NAME, description' starts a pattern, and each
 * following line defines one family of parallel lines for that pattern. The single static method
 * creates a new list, appends every line in file order and returns it. It reads and writes no
 * shared state, so callers need no particular call order. Joining the returned strings with line
 * breaks reproduces the file text, including its comment and blank lines.
 */
#region Namespaces
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Architecture;
#endregion
namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {


        /// <summary>
        /// Every call builds the whole definition again from literals, so each caller gets its own
        /// new list. A caller can change, filter or sort that list without affecting later calls.
        /// Nothing is read from a file or from an open model, so the content is identical on every
        /// call.
        /// </summary>
        public static System.Collections.Generic.List<string> GetAcadPatterns()
        {

            // The list order is the file order, and that order matters. Each line-family entry
            // belongs to the nearest '*' header above it. Inserting, removing or reordering
            // entries can therefore attach a family to the wrong pattern or leave a header with no
            // lines.
            System.Collections.Generic.List<string> patterns = new System.Collections.Generic.List<string>();
            // Entries beginning with ';;' are comment lines in this format and carry no geometry.
            // Anything that parses the list has to skip them rather than read them as a header or
            // as a line family.
            patterns.Add(";;");
            patterns.Add(";;  Copyright (C) 1991-2011 by Autodesk, Inc.  All Rights Reserved.");
            patterns.Add(";;  Version 2.0");
            patterns.Add(";;  AutoCAD Schraffurmuster");
            patterns.Add(";;  An ISO-Skalierung angepa?t");
            patterns.Add(";;");
            patterns.Add(";;");
            patterns.Add(";;  Anmerkung: Um die Migration dieser Datei beim Aktualisieren auf");
            patterns.Add(";;  zuk?nftige Versionen von AutoCAD zu vereinfachen, sollten Sie Ihre");
            patterns.Add(";;  benutzerspezifischen ?nderungen zum Abschnitt Benutzerdefinierte");
            patterns.Add(";;  Schraffurmuster am Ende dieser Datei hinzuf?gen.");
            patterns.Add(";;");
            // A header gives the pattern name before its first comma and a description after it.
            // The pattern runs until the next '*' entry. The German descriptions are kept exactly
            // as stored; name matching should rely only on the part before the comma.
            patterns.Add("*SOLID, Fl?chenf?llung");
            // Each family line reads: angle in degrees, origin x, origin y, shift along the line
            // direction between neighbouring lines, perpendicular spacing, then an optional dash
            // list. Here the angle is 45, the origin is 0,0, the shift is 0, the spacing is .125,
            // and there is no dash list, so the lines are continuous. The leading-dot number and
            // the missing spaces after commas mean field parsing must trim whitespace and accept
            // '.125'-style values.
            patterns.Add("45, 0,0, 0,.125");
            patterns.Add("*ANGLE, Winkel Stahl");
            // In a dash list, positive values are drawn dashes and negative values are gaps; one
            // period is the sum of their absolute values. Here 5.08 drawn plus 1.905 blank gives
            // 6.985, which equals the spacing, so both this family and the vertical one after it
            // repeat on a 6.985 grid. Many entries end with a trailing space, so a comma split
            // leaves whitespace on the last field.
            patterns.Add("0, 0, 0, 0, 6.985, 5.08, -1.905 ");
            patterns.Add("90, 0, 0, 0, 6.985, 5.08, -1.905 ");
            patterns.Add("*ANSI31, ANSI Eisen, Ziegel, Mauerwerk");
            // A family with no dash list draws unbroken lines. ANSI31 is therefore plain 45-degree
            // lines every 3.175.
            patterns.Add("45, 0, 0, 0, 3.175 ");
            patterns.Add("*ANSI32, ANSI Stahl");
            patterns.Add("45, 0, 0, 0, 9.525 ");
            // This second family has the same angle and spacing as the first but starts 4.49013
            // further along x. Its lines fall between those of the first family, forming paired
            // lines. Removing it would leave single evenly spaced lines.
            patterns.Add("45, 4.49013, 0, 0, 9.525 ");
            patterns.Add("*ANSI33, ANSI Bronze, Messing, Kupfer");
            patterns.Add("45, 0, 0, 0, 6.35 ");
            // Only the offset family is broken: a 3.175 dash, then a 1.5875 gap, giving a period
            // of 4.7625. The first family stays continuous.
            patterns.Add("45, 4.49013, 0, 0, 6.35, 3.175, -1.5875 ");
            patterns.Add("*ANSI34, ANSI Plastik, Gummi");
            // ANSI34 uses four 45-degree families, all spaced 19.05, with x origins stepping 0,
            // 4.49013, 8.98026 and 13.4704. The four lines form a group, and the group repeats
            // every 19.05.
            patterns.Add("45, 0, 0, 0, 19.05 ");
            patterns.Add("45, 4.49013, 0, 0, 19.05 ");
            patterns.Add("45, 8.98026, 0, 0, 19.05 ");
            patterns.Add("45, 13.4704, 0, 0, 19.05 ");
            patterns.Add("*ANSI35, ANSI feuerfester Ziegel, feuerfestes Material");
            patterns.Add("45, 0, 0, 0, 6.35 ");
            // A zero in a dash list is a dot. This list draws a 7.9375 dash, a 1.5875 gap, a dot
            // and another 1.5875 gap, for a period of 7.9375 + 1.5875 + 0 + 1.5875 = 11.1125.
            patterns.Add("45, 4.49013, 0, 0, 6.35, 7.9375, -1.5875, 0, -1.5875 ");
            patterns.Add("*ANSI36, ANSI Marmor, Schiefer, Glas");
            // A nonzero shift of 5.55625 together with a spacing of 3.175 makes each neighbouring
            // line start its dash pattern 5.55625 further along. The breaks are therefore
            // staggered rather than lined up across lines.
            patterns.Add("45, 0, 0, 5.55625, 3.175, 7.9375, -1.5875, 0, -1.5875 ");
            patterns.Add("*ANSI37, ANSI Blei, Zink, Magnesium, L?rm-/W?rme-/Elektro-Isolation");
            patterns.Add("45, 0, 0, 0, 3.175 ");
            // Two continuous families at 45 and 135 degrees with equal 3.175 spacing cross each
            // other, giving a diamond grid.
            patterns.Add("135, 0, 0, 0, 3.175 ");
            patterns.Add("*ANSI38, ANSI Aluminum");
            patterns.Add("45, 0, 0, 0, 3.175 ");
            // The crossing family is broken: a 7.9375 dash and a 4.7625 gap give a period of 12.7.
            // The 6.35 shift staggers the breaks between neighbouring lines.
            patterns.Add("135, 0, 0, 6.35, 3.175, 7.9375, -4.7625 ");
            patterns.Add("*AR-B816, 8x16 Ziegelverband ohne Fugen");
            patterns.Add("0, 0, 0, 0, 203.2 ");
            // The vertical family draws 203.2, leaves 203.2 blank (period 406.4) and shifts 203.2,
            // which is half a period. Each vertical line therefore has its dash where its
            // neighbour has its gap, so the joints between the continuous horizontal lines (spaced
            // 203.2) are staggered.
            patterns.Add("90, 0, 0, 203.2, 203.2, 203.2, -203.2 ");
            patterns.Add("*AR-B816C, 8x16 Ziegelverband mit Fugen");
            // Dash 396.875 plus gap 9.525 gives a period of 406.4. The second horizontal family
            // starts at x -203.2 and y 9.525, a half-period shift that doubles each course line
            // with offset breaks.
            patterns.Add("0, 0, 0, 203.2, 203.2, 396.875, -9.525 ");
            patterns.Add("0, -203.2, 9.525, 203.2, 203.2, 396.875, -9.525 ");
            // A dash list may begin with a gap: -212.725 then 193.675 again sums to 406.4. The
            // vertical lines therefore start blank and draw only in the upper part of each period.
            patterns.Add("90, 0, 0, 203.2, 203.2, -212.725, 193.675 ");
            patterns.Add("90, -9.525, 0, 203.2, 203.2, -212.725, 193.675 ");
            patterns.Add("*AR-B88, 8x8 Ziegelverband ohne Fugen");
            patterns.Add("0, 0, 0, 0, 203.2 ");
            patterns.Add("90, 0, 0, 203.2, 101.6, 203.2, -203.2 ");
            patterns.Add("*AR-BRELM, Ziegelverband mit Fugen");
            // The horizontal families repeat every 135.484 with a 193.675 dash and a 9.525 gap, a
            // period of 203.2. The vertical families further down use 57.15 + 78.334 = 135.484, so
            // their period matches the horizontal spacing.
            patterns.Add("0, 0, 0, 0, 135.484, 193.675, -9.525 ");
            patterns.Add("0, 0, 57.15, 0, 135.484, 193.675, -9.525 ");
            patterns.Add("0, 50.8, 67.7418, 0, 135.484, 92.075, -9.525 ");
            patterns.Add("0, 50.8, 124.892, 0, 135.484, 92.075, -9.525 ");
            patterns.Add("90, 0, 0, 0, 203.2, 57.15, -78.334 ");
            patterns.Add("90, -9.525, 0, 0, 203.2, 57.15, -78.334");
            patterns.Add("90, 50.8, 67.7418, 0, 101.6, 57.15, -78.334");
            patterns.Add("90, 41.275, 67.7418, 0, 101.6, 57.15, -78.334");
            patterns.Add("*AR-BRSTD, Ziegelverband ohne Fugen");
            patterns.Add("0, 0, 0, 0, 67.7418 ");
            patterns.Add("90, 0, 0, 67.7418, 101.6, 67.7418, -67.7418 ");
            patterns.Add("*AR-CONC, Kies");
            // Shift and spacing can be negative (here -149.807), and angles are arbitrary
            // decimals. Dash 19.05 plus gap 209.55 gives a period of 228.6: short strokes
            // separated by long gaps.
            patterns.Add("50, 0, 0, 104.896, -149.807, 19.05, -209.55 ");
            // Entries in this pattern switch between spaced and unspaced commas and carry many
            // decimals. A field reader that depends on a fixed layout or column width would
            // misread them.
            patterns.Add("355, 0, 0, -51.76101082,187.25814969, 15.24, -167.64058417");
            patterns.Add("100.4514447,15.182007,-1.3282535,145.5569059,-176.270089,16.1900088,-178.0902446");
            patterns.Add("46.1842, 0, 50.8, 157.343, -224.71, 28.575, -314.325 ");
            patterns.Add("96.63555761,22.5899,47.2965,218.33577212,-264.40480444,24.28502314,-267.13560816");
            patterns.Add("351.18415117,0,50.8,196.67912063,280.88740361,22.85996707,-251.45973192");
            patterns.Add("21, 25.4, 38.1, 104.89565868, -149.80652586, 19.05, -209.55 ");
            patterns.Add("326, 25.4, 38.1, -51.7604, 187.258, 15.24, -167.64 ");
            patterns.Add("71.451445,38.0345326,29.5779001,145.5567546,-176.2700748,16.1900088,-178.0899376");
            // This list holds dots only (0, -165.608, 0, -170.18, 0, -168.275), giving three dots
            // per period at uneven intervals. The run of spaces after the first zero is more
            // whitespace that field trimming must remove.
            patterns.Add("37.5, 0, 0, 53.9242, 65.2018, 0,        -165.608, 0, -170.18, 0, -168.275 ");
            patterns.Add("7.5, 0, 0, 79.3242, 90.6018, 0, -97.028, 0, -161.798, 0, -64.135 ");
            // The angle here is negative (-32.5). Code handling these values cannot assume angles
            // lie within 0 to 360.
            patterns.Add("-32.5, -56.642, 0, 117.434, 68.0212, 0, -63.5, 0, -198.12, 0, -262.89 ");
            patterns.Add("-42.5, -82.042, 0, 92.0344, 118.821, 0, -82.55, 0, -131.572, 0, -186.69 ");
            patterns.Add("*AR-HBONE, Parkett (Fischgr?tenmuster) @ 45 Grad");
            // Dash 304.8 plus gap 101.6 gives a period of 406.4. The 135-degree family starts at
            // 71.842,71.842 with shift 101.6 and spacing -101.6, so its strokes meet the 45-degree
            // strokes and form the herringbone.
            patterns.Add("45, 0, 0, 101.6, 101.6, 304.8, -101.6 ");
            patterns.Add("135, 71.842, 71.842, 101.6, -101.6, 304.8, -101.6 ");
            patterns.Add("*AR-PARQ1, 2x12 Parkett 12x12");
            // Seven vertical families sit at x = 0, 50.8 … 304.8, stepping 50.8. Each draws 304.8
            // and skips 304.8 (period 609.6), and the 304.8 shift alternates which square is
            // filled on neighbouring repeats.
            patterns.Add("90, 0, 0, 304.8, 304.8, 304.8, -304.8 ");
            patterns.Add("90, 50.8, 0, 304.8, 304.8, 304.8, -304.8 ");
            patterns.Add("90, 101.6, 0, 304.8, 304.8, 304.8, -304.8 ");
            patterns.Add("90, 152.4, 0, 304.8, 304.8, 304.8, -304.8 ");
            patterns.Add("90, 203.2, 0, 304.8, 304.8, 304.8, -304.8 ");
            patterns.Add("90, 254, 0, 304.8, 304.8, 304.8, -304.8 ");
            patterns.Add("90, 304.8, 0, 304.8, 304.8, 304.8, -304.8 ");
            // The seven horizontal families start at y = 304.8 and step 50.8 up to 609.6. They use
            // shift 304.8 and a negative spacing of -304.8, so successive lines step the opposite
            // way in the perpendicular direction. The result is strips running crosswise to the
            // vertical block.
            patterns.Add("0, 0, 304.8, 304.8, -304.8, 304.8, -304.8 ");
            patterns.Add("0, 0, 355.6, 304.8, -304.8, 304.8, -304.8 ");
            patterns.Add("0, 0, 406.4, 304.8, -304.8, 304.8, -304.8 ");
            patterns.Add("0, 0, 457.2, 304.8, -304.8, 304.8, -304.8 ");
            patterns.Add("0, 0, 508, 304.8, -304.8, 304.8, -304.8 ");
            patterns.Add("0, 0, 558.8, 304.8, -304.8, 304.8, -304.8 ");
            patterns.Add("0, 0, 609.6, 304.8, -304.8, 304.8, -304.8 ");
            patterns.Add("*AR-RROOF, REET-Dach");
            // This list has two dash/gap pairs: 381 and -50.8, then 127 and -25.4, for a period of
            // 584.2. The next family uses a negative shift of -25.4.
            patterns.Add("0, 0, 0, 55.88, 25.4, 381, -50.8, 127, -25.4 ");
            patterns.Add("0, 33.782, 12.7, -25.4, 33.782, 76.2, -8.382, 152.4, -19.05 ");
            patterns.Add("0, 12.7, 21.59, 132.08, 17.018, 203.2, -35.56, 101.6, -25.4 ");
            patterns.Add("*AR-RSHKE, Schindeldach");
            // All three horizontal families repeat every 863.6. For this one, 152.4 + 127 + 177.8
            // + 76.2 + 228.6 + 101.6 = 863.6. The next two give 127 + 482.6 + 101.6 + 152.4 and
            // 76.2 + 787.4, both also 863.6, so the courses stay aligned.
            patterns.Add("0, 0, 0, 647.7, 304.8, 152.4,   -127, 177.8, -76.2, 228.6, -101.6 ");
            patterns.Add("0, 152.4, 12.7, 647.7, 304.8, 127, -482.6, 101.6, -152.4 ");
            patterns.Add("0, 457.2, -19.05, 647.7, 304.8, 76.2, -787.4 ");
            // The vertical shingle joints all repeat every 1219.2: 292.1 + 927.1 here and 285.75 +
            // 933.45 in the next family. Only the dash length and origin differ between them.
            patterns.Add("90, 0, 0, 304.8, 215.9, 292.1, -927.1 ");
            patterns.Add("90, 152.4, 0, 304.8, 215.9, 285.75, -933.45 ");
            patterns.Add("90, 279.4, 0, 304.8, 215.9, 266.7, -952.5 ");
            patterns.Add("90, 457.2, -19.05, 304.8, 215.9, 292.1, -927.1 ");
            patterns.Add("90, 533.4, -19.05, 304.8, 215.9, 292.1, -927.1 ");
            patterns.Add("90, 762, 0, 304.8, 215.9, 279.4, -939.8 ");
            patterns.Add("*AR-SAND, Sand");
            // AR-SAND uses the same four-family dot-only structure as the end of AR-CONC, with
            // smaller shifts and spacings, so the dots are denser.
            patterns.Add("37.5, 0, 0, 28.5242, 39.8018, 0,        -38.608, 0, -43.18, 0, -41.275 ");
            patterns.Add("7.5, 0, 0, 53.9242, 65.2018, 0, -20.828, 0, -34.798, 0, -13.335 ");
            patterns.Add("-32.5, -31.242, 0, 66.6344, 42.6212, 0, -12.7, 0, -45.72, 0, -59.69 ");
            patterns.Add("-42.5, -31.242, 0, 41.2344, 68.0212, 0, -6.35, 0, -29.972, 0, -34.29");
            patterns.Add("*BOX, Box Stahl");
            // BOX combines continuous vertical lines at x 0 and 6.35 with broken families spaced
            // 25.4. Some broken lists start with a gap (-6.35, 6.35) and others with a dash (6.35,
            // -6.35), which places dashes on alternating halves.
            patterns.Add("90, 0, 0, 0, 25.4 ");
            patterns.Add("90, 6.35, 0, 0, 25.4 ");
            patterns.Add("0, 0, 0, 0, 25.4, -6.35, 6.35 ");
            patterns.Add("0, 0, 6.35, 0, 25.4, -6.35, 6.35 ");
            patterns.Add("0, 0, 12.7, 0, 25.4, 6.35, -6.35 ");
            patterns.Add("0, 0, 19.05, 0, 25.4, 6.35, -6.35 ");
            patterns.Add("90, 12.7, 0, 0, 25.4, 6.35, -6.35 ");
            patterns.Add("90, 19.05, 0, 0, 25.4, 6.35, -6.35 ");
            patterns.Add("*BRASS, Messing");
            // BRASS alternates a continuous horizontal line with a broken one offset by 3.175 in
            // y. The broken line uses dash 3.175 and gap 1.5875.
            patterns.Add("0, 0, 0, 0, 6.35 ");
            patterns.Add("0, 0, 3.175, 0, 6.35, 3.175, -1.5875 ");
            patterns.Add("*BRICK, Ziegel- oder mauerwerkartige Oberfl?che");
            patterns.Add("0, 0, 0, 0, 6.35 ");
            // The two vertical families use opposite dash lists (6.35, -6.35 and -6.35, 6.35). One
            // draws where the other is blank, so the vertical joints alternate between courses.
            patterns.Add("90, 0, 0, 0, 12.7, 6.35, -6.35 ");
            patterns.Add("90, 6.35, 0, 0, 12.7, -6.35, 6.35 ");
            patterns.Add("*BRSTONE, Ziegel und Steine");
            patterns.Add("0, 0, 0, 0, 8.382 ");
            patterns.Add("90, 22.86, 0, 8.382, 12.7, 8.382, -8.382 ");
            patterns.Add("90, 20.32, 0, 8.382, 12.7, 8.382, -8.382 ");
            // Each of these short families starts with a 22.86 gap and then draws 2.54, a period
            // of 25.4. Their y origins step by 1.397 (1.397 … 6.985), stacking short strokes in
            // one column.
            patterns.Add("0, 22.86, 1.397, 12.7, 8.382, -22.86, 2.54 ");
            patterns.Add("0, 22.86, 2.794, 12.7, 8.382, -22.86, 2.54 ");
            patterns.Add("0, 22.86, 4.191, 12.7, 8.382, -22.86, 2.54 ");
            patterns.Add("0, 22.86, 5.588, 12.7, 8.382, -22.86, 2.54 ");
            patterns.Add("0, 22.86, 6.985, 12.7, 8.382, -22.86, 2.54 ");
            patterns.Add("*CLAY, Ton");
            patterns.Add("0, 0, 0, 0, 4.7625 ");
            patterns.Add("0, 0, 0.79375, 0, 4.7625 ");
            patterns.Add("0, 0, 1.5875, 0, 4.7625 ");
            patterns.Add("0, 0, 3.175, 0, 4.7625, 4.7625, -3.175 ");
            patterns.Add("*CORK, Kork");
            patterns.Add("0, 0, 0, 0, 3.175 ");
            // Three 135-degree families start at x 1.5875, 2.38125 and 3.175, all at y -1.5875.
            // With dash 4.49013 and an equal gap, they draw short diagonal bundles across the
            // horizontal lines.
            patterns.Add("135, 1.5875, -1.5875, 0, 8.98026, 4.49013, -4.49013 ");
            patterns.Add("135, 2.38125, -1.5875, 0, 8.98026, 4.49013, -4.49013 ");
            patterns.Add("135, 3.175, -1.5875, 0, 8.98026, 4.49013, -4.49013 ");
            patterns.Add("*CROSS, Eine Reihe von Kreuzen");
            // The horizontal dash runs from x 0 to 3.175, and a 9.525 gap completes a 12.7 period.
            // The vertical family starts at 1.5875,-1.5875, so its 3.175 dash spans y -1.5875 to
            // 1.5875 and crosses the horizontal dash at its midpoint, 1.5875,0.
            patterns.Add("0, 0, 0, 6.35, 6.35, 3.175, -9.525 ");
            patterns.Add("90, 1.5875, -1.5875, 6.35, 6.35, 3.175, -9.525 ");
            patterns.Add("*DASH, Gestrichelte Linien");
            patterns.Add("0, 0, 0, 3.175, 3.175, 3.175, -3.175 ");
            patterns.Add("*DOLMIT, Geologische Gesteinsschichten");
            patterns.Add("0, 0, 0, 0, 6.35 ");
            // The second family carries fields with about 28 significant digits. Parsing them into
            // double rounds them to roughly 15 to 17 digits, so re-emitted text will not match the
            // stored strings character for character.
            patterns.Add("45, 0, 0, 0, 17.9605,8.98025612106915355989072339,-17.9605122421383071197814467");
            patterns.Add("*DOTS, Eine Reihe von Punkten");
            // The dash list is a dot followed by a 1.5875 gap. Lines spaced 1.5875 with a shift of
            // 0.79375, half the period, give a staggered field of dots.
            patterns.Add("0, 0, 0, 0.79375, 1.5875, 0, -1.5875 ");
            patterns.Add("*EARTH, Erde oder Grund (unterirdisch)");
            // EARTH uses three horizontal and three vertical families, all with dash 6.35 and gap
            // 6.35. The vertical families start at y 5.55625 so they fill the blank halves left by
            // the horizontal ones.
            patterns.Add("0, 0, 0, 6.35, 6.35, 6.35, -6.35 ");
            patterns.Add("0, 0, 2.38125, 6.35, 6.35, 6.35, -6.35 ");
            patterns.Add("0, 0, 4.7625, 6.35, 6.35, 6.35, -6.35 ");
            patterns.Add("90, 0.79375, 5.55625, 6.35, 6.35, 6.35, -6.35 ");
            patterns.Add("90, 3.175, 5.55625, 6.35, 6.35, 6.35, -6.35 ");
            patterns.Add("90, 5.55625, 5.55625, 6.35, 6.35, 6.35, -6.35 ");
            patterns.Add("*ESCHER, Escher-Muster");
            // Every ESCHER family uses spacing 26.3964542936 and a shift of ±15.24, so all
            // families lie on one shared lattice. Each dash list sums to 30.48: 27.94 + 2.54 here,
            // and 5.08 + 25.4 and 17.78 + 12.7 in the later families.
            patterns.Add("60, 0, 0, -15.24, 26.3964542936, 27.94, -2.54 ");
            patterns.Add("180, 0, 0, -15.24, 26.3964542936, 27.94, -2.54 ");
            patterns.Add("300, 0, 0, 15.24, 26.3964542936, 27.94, -2.54 ");
            // The short 5.08 strokes at 60, 180 and 300 degrees are placed by their origins alone,
            // for example -1.27,±2.199704516 and 5.08,±8.7988180894. Changing one origin moves a
            // single stroke out of the tiling.
            patterns.Add("60, 2.54, 0, -15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("300, 2.54, 0, 15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("60, -1.27, 2.199704516, -15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("180, -1.27, 2.199704516, -15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("300, -1.27, -2.199704516, 15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("180, -1.27, -2.199704516, -15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("60, -10.16, 0, -15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("300, -10.16, 0, 15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("60, 5.08, -8.7988180894, -15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("180, 5.08, -8.7988180894, -15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("300, 5.08, 8.7988180894, 15.24, 26.3964542936, 5.08, -25.4 ");
            patterns.Add("180, 5.08, 8.7988180894, -15.24, 26.3964542936, 5.08, -25.4 ");
            // The 17.78-long strokes at 0, 120 and 240 degrees use origins symmetric about the x
            // axis (±4.3994090574, ±2.199704516, ±6.5991135734). They form the inner outlines of
            // the pattern.
            patterns.Add("0, 5.08, 4.3994090574, -15.24, 26.3964542936, 17.78, -12.7 ");
            patterns.Add("0, 5.08, -4.3994090574, -15.24, 26.3964542936, 17.78, -12.7 ");
            patterns.Add("120, 1.27, 6.5991135734, 15.24, 26.3964542936, 17.78, -12.7 ");
            patterns.Add("120, -6.35, 2.199704516, 15.24, 26.3964542936, 17.78, -12.7 ");
            patterns.Add("240, -6.35, -2.199704516, 15.24, 26.3964542936, 17.78, -12.7 ");
            patterns.Add("240, 1.27, -6.5991135734, 15.24, 26.3964542936, 17.78, -12.7 ");
            patterns.Add("*FLEX, Biegsames Material");
            // FLEX pairs a broken horizontal line (6.35 on, 6.35 off) with a 45-degree family. The
            // diagonal list sums to 1.5875 + 5.8052561314 + 1.5875 + 8.9802561314 = 17.9605122628.
            patterns.Add("0, 0, 0, 0, 6.35, 6.35, -6.35 ");
            patterns.Add("45,6.35,0,4.490128053,4.490128053,1.5875,-5.8052561314,1.5875,-8.9802561314");
            patterns.Add("*GOST_GLASS,Glasmaterial");
            // These headers have no space after the comma, so splitting the header must trim the
            // description. The families use plain integers and a negative spacing of -6. Dash 5
            // plus gap 7 gives a period of 12.
            patterns.Add("45, 0, 0, 6, -6, 5, -7");
            patterns.Add("45, 2.121320, 0, 6, -6, 2, -10");
            patterns.Add("45, 0, 2.121320, 6, -6, 2, -10");
            patterns.Add("*GOST_WOOD,Holzmaterial");
            // All three wood families repeat every 12: 10 + 2 for the outer lines, and 6 + 1.5 + 3
            // + 1.5 for the middle one. Their origins (0,0), (2,-2) and (4,-5) offset the breaks.
            patterns.Add("90, 0, 0, 0, -6, 10, -2");
            patterns.Add("90, 2, -2, 0, -6, 6, -1.5, 3, -1.5");
            patterns.Add("90, 4, -5, 0, -6, 10, -2");
            patterns.Add("*GOST_GROUND,Boden");
            // Each of these lists holds a single positive length of 20 with no following gap. One
            // period is therefore a drawn dash that joins the next, and the three families at x 0,
            // 3 and 6 draw continuous lines.
            patterns.Add("45, 0, 0, 10, -10, 20");
            patterns.Add("45, 3, 0, 10, -10, 20");
            patterns.Add("45, 6, 0, 10, -10, 20");
            patterns.Add("*GRASS, Grasfl?che");
            // The two diagonal families each draw 4.7625 and skip 20.6375, a period of 25.4. That
            // equals their spacing, so each blade pair repeats once per grid cell.
            patterns.Add("90, 0, 0, 17.96051224, 17.96051224, 4.7625, -31.15852448");
            patterns.Add("45, 0, 0, 0, 25.4, 4.7625, -20.6375 ");
            patterns.Add("135, 0, 0, 0, 25.4, 4.7625, -20.6375 ");
            patterns.Add("*GRATE, Gitterfl?che");
            // GRATE combines horizontal lines every 0.79375 with vertical lines every 3.175,
            // giving a dense rectangular grid.
            patterns.Add("0, 0, 0, 0, 0.79375 ");
            patterns.Add("90, 0, 0, 0, 3.175 ");
            patterns.Add("*GRAVEL, Kiesmuster");
            // Each GRAVEL entry is its own family with an individual angle, a large shift, a small
            // spacing and one short dash followed by a long gap. Together they scatter single
            // strokes that outline stones. Values such as '.254' and '0.0' again need tolerant
            // number parsing.
            patterns.Add("228.0127875,18.288,25.4,305.85067529778,1.88796713245,3.4172144,-338.30483639565");
            patterns.Add("184.969741,16.002,22.86,-305.8545235377,1.10019612724,5.8640472,-580.54048893524");
            patterns.Add("132.5104471,10.16,22.352,-377.59492241548,1.56030959675,4.1348152,-409.347227941");
            patterns.Add("267.273689,.254,16.002,-508.63316875916,1.20815479432,5.3400452,-528.66437425738");
            patterns.Add("292.83365418,0.0,10.668,-330.19770134945,1.23208097566,5.236337,-518.39807745344");
            patterns.Add("357.273689,2.032,5.842,-508.63316875916,1.20815479432,5.3400452,-528.66437425738");
            patterns.Add("37.69424047,7.366,5.588,-416.58997273292,.91357450169,7.0619366,-699.13115314247");
            patterns.Add("72.25532837,12.954,9.906,586.40373773403,.96766293399,6.6671952,-660.05256601905");
            patterns.Add("121.42956562,14.986,16.256,387.71230339293,1.2040754753,5.35813,-530.45545698712");
            patterns.Add("175.2363583,12.192,20.828,-280.5442400419,2.10935518695,6.1171328,-299.7393695");
            patterns.Add("222.3974378,6.096,21.336,413.48123885686,.81554484621,7.9107792,-783.16772512177");
            patterns.Add("138.81407483,25.4,15.748,234.164238558,2.38943100688,2.7000454,-267.30565824344");
            patterns.Add("171.4692344,23.368,17.526,-334.082478726,1.25594916784,5.1368198,-508.5463899704");
            patterns.Add("225.00000,18.288,18.288,17.96051224214,17.96051224214,3.5920934,-32.32893108428");
            patterns.Add("203.19859051,16.51,21.336,-136.74251918,3.33518339548,1.9344132,-191.50622368894");
            patterns.Add("291.80140949,14.732,20.574,-80.18324702488,4.71666158921,2.7356562,-134.0475299");
            patterns.Add("30.96375653,15.748,18.034,91.47734531502,4.35606406258,4.4431966,-143.6629815291");
            patterns.Add("161.56505118,19.558,20.32,-56.2252967978,8.03218525675,3.2128714,-77.10898116828");
            patterns.Add("16.389540334,0.0,20.574,265.17991128726,1.43340492604,4.50088,-445.58826672539");
            patterns.Add("70.34617594,4.318,21.844,-297.29446803469,1.70858889651,3.7759894,-373.822156782");
            patterns.Add("293.19859051,19.558,25.4,-136.7425191801,3.33518339548,3.868801,-189.57183588894");
            patterns.Add("343.61045967,21.082,21.844,-265.17991128725,1.433404926,4.50088,-445.5882667254");
            patterns.Add("339.44395478,0.0,4.826,-136.75087638398,2.97284513779,4.340352,-212.67734313106");
            patterns.Add("294.7751406,4.064,3.302,-306.90424056705,1.77401295215,3.6367212,-360.0359338072");
            patterns.Add("66.80140949,19.812,0.0,136.74251918012,3.33518339452,3.868801,-189.57183588894");
            patterns.Add("17.35402464,21.336,3.556,-345.47402804977,1.51523696536,4.2578274,-421.523759802");
            patterns.Add("69.44395478,7.366,0.0,-136.75087638396,2.97284513874,2.170176,-214.84751913106");
            patterns.Add("101.309932474,18.288,0.0,104.60834648271,4.98134983255,1.295146,-128.21994964526");
            patterns.Add("165.963756532,18.034,1.27,-80.085263387,6.16040487582,5.236337,-99.49054589069");
            patterns.Add("186.00900596,12.954,2.54,-255.26337856879,1.32949676118,4.85267,-480.41364863337");
            patterns.Add("303.69006753,15.748,15.748,-56.35753993648,7.0446924921,3.6632388,-87.9177635968");
            patterns.Add("353.15722659,17.78,12.7,434.77679606606,1.0087628707,6.3955676,-633.16009065031");
            patterns.Add("60.9453959,24.13,11.938,-204.76648550216,2.46706609031,2.6150824,-258.8939231811");
            // Here shift and spacing are both 25.4, and 1.524 + 23.876 = 25.4. The stroke
            // therefore repeats exactly once per 25.4 cell.
            patterns.Add("90.0000000,25.4,14.224,25.4,25.4,1.524,-23.876");
            patterns.Add("120.25643716,12.446,3.302,-204.77318477297,1.8283320086,3.5286696,-349.339407732");
            patterns.Add("48.01278750,10.668,6.35,305.85067529778,1.88796713138,6.8344288,-334.88762199565");
            // As in the other axis-aligned gravel entries, 6.604 drawn plus 18.796 blank equals
            // the 25.4 cell.
            patterns.Add("0.000000000,15.24,11.43,25.4,25.4,6.604,-18.796");
            patterns.Add("325.3048465,21.844,11.43,310.04235091354,-1.6064370526,4.0160956,-397.5931672414");
            patterns.Add("254.0546041,25.146,9.144,104.6687497289,3.48895832444,3.6982908,-181.21650038772");
            patterns.Add("207.64597536,24.13,5.588,545.36007557253,1.07143433066,6.021451,-596.12464422938");
            patterns.Add("175.42607874,18.796,2.794,331.1739336186,1.01276432357,6.3702946,-630.6584645624");

            // HEX uses spacing 5.4992613154 and, in every family, a 3.175 dash followed by a 6.35
            // gap (period 9.525). The 60-degree family starts at x 3.175, where the horizontal
            // dash ends, so adjacent edges of each hexagon meet.
            patterns.Add("*HEX, Sechsecke");
            patterns.Add("0, 0, 0, 0, 5.4992613154, 3.175, -6.35 ");
            patterns.Add("120, 0, 0, 0, 5.4992613154, 3.175, -6.35 ");
            patterns.Add("60, 3.175, 0, 0, 5.4992613154, 3.175, -6.35 ");
            patterns.Add("*HONEY, Wabenmuster");
            patterns.Add("0, 0, 0, 4.7625, 2.749630645, 3.175, -6.35 ");
            patterns.Add("120, 0, 0, 4.7625, 2.749630645, 3.175, -6.35 ");
            // Unlike the other two families, this list starts with a 3.175 gap and then draws
            // 6.35. That reversal is what places the third edge of each cell.
            patterns.Add("60, 3.175, 0, 4.7625, 2.749630645, -3.175, 6.35");
            patterns.Add("*HOUND, Hahnentrittmuster");
            // HOUND draws 25.4 and skips 12.7 (period 38.1) on lines spaced 1.5875. The vertical
            // family uses shift -6.35 where the horizontal one uses 6.35, mirroring the stagger.
            patterns.Add("0, 0, 0, 6.35, 1.5875, 25.4, -12.7 ");
            patterns.Add("90, 0, 0, -6.35, 1.5875, 25.4, -12.7 ");
            patterns.Add("*INSUL, Isolationsmaterial");
            patterns.Add("0, 0, 0, 0, 9.525 ");
            // INSUL repeats every 9.525: one continuous line and two lines at y 3.175 and 6.35
            // with 3.175 dashes and 3.175 gaps.
            patterns.Add("0, 0, 3.175, 0, 9.525, 3.175, -3.175 ");
            patterns.Add("0, 0, 6.35, 0, 9.525, 3.175, -3.175 ");
            patterns.Add(";;");
            // This comment block introduces the ISO line-type patterns. It is data in the list
            // and, like every ';;' entry, carries no geometry.
            patterns.Add(";;  Schraffurmusterdefinition in bezug auf ISO/DIS 12011 Linientypen");
            patterns.Add(";;");
            patterns.Add(";;  (Breite * 5 = Abstand zwischen Linien)");
            patterns.Add(";;");
            patterns.Add(";;  Die Gr??e der Liniensegmente, die das folgende Schraffurmuster bestimmen,");
            patterns.Add(";;  bezieht sich auf die ISO/DIS 12011-Linientypen.");
            patterns.Add(";;  Grundlage der Definition ist die Stiftbreite 1 mm. Um sie mit den ?brigen");
            patterns.Add(";;  in ISO/DIS 12011 vordefinierten Stiftbreiten zu verwenden, mu? die Linie mit");
            patterns.Add(";;  einem geeigneten Wert skaliert werden (z. B. Stiftbreite 0,5 mm -> Ltfaktor 0.5).");
            patterns.Add(";;");
            patterns.Add("*ACAD_ISO02W100, Strichlinie");
            patterns.Add("0, 0,0, 0,5, 12,-3");
            patterns.Add("*ACAD_ISO03W100, Gestrichelt mit Abstand");
            patterns.Add("0, 0,0, 0,5, 12,-18");
            patterns.Add("*ACAD_ISO04W100, Lang gestrichelt punktiert");
            // The dash lists mix dashes and short 0.5 strokes. Here 24 + 3 + 0.5 + 3 gives a
            // period of 30.5.
            patterns.Add("0, 0,0, 0,5, 24,-3,.5,-3");
            patterns.Add("*ACAD_ISO05W100, Lang gestrichelt doppelpunktiert");
            patterns.Add("0, 0,0, 0,5, 24,-3,.5,-3,.5,-3");
            patterns.Add("*ACAD_ISO06W100, Lang gestrichelt dreifachpunktiert");
            // A two-family pattern adds its third dot on a second line. Both lists sum to 37.5: 24
            // + 3 + .5 + 3 + .5 + 6.5, and 34 + .5 + 3. The first list ends its last dot at 31,
            // leaving a gap up to 37.5, and the second family draws its dot at 34, inside that
            // gap.
            patterns.Add("0, 0,0, 0,5, 24,-3,.5,-3,.5,-6.5");
            patterns.Add("0, 0,0, 0,5, -34,.5,-3");
            patterns.Add("*ACAD_ISO07W100, Punktiert");
            // The dots are 0.5-long dashes, not zero-length dots. This gives 0.5 drawn and 3
            // blank, a period of 3.5.
            patterns.Add("0, 0,0, 0,5, .5,-3");
            patterns.Add("*ACAD_ISO08W100, Lang-kurz gestrichelt");
            patterns.Add("0, 0,0, 0,5, 24,-3,6,-3");
            patterns.Add("*ACAD_ISO09W100, Lang-kurz-kurz gestrichelt");
            patterns.Add("0, 0,0, 0,5, 24,-3,6,-3,6,-3");
            patterns.Add("*ACAD_ISO10W100, Strichpunktlinie");
            patterns.Add("0, 0,0, 0,5, 12,-3,.5,-3");
            patterns.Add("*ACAD_ISO11W100, Zwei Striche, Punkt");
            patterns.Add("0, 0,0, 0,5, 12,-3,12,-3,.5,-3");
            patterns.Add("*ACAD_ISO12W100, Strich, zwei Punkte");
            patterns.Add("0, 0,0, 0,5, 12,-3,.5,-3,.5,-3");
            patterns.Add("*ACAD_ISO13W100, Zwei Striche, zwei Punkte");
            // The two lists both sum to 37: 12 + 3 + 12 + 3 + .5 + 6.5, and 33.5 + .5 + 3. The
            // first list's dot ends at 30.5, and the second family adds a dot at 33.5, inside the
            // trailing 6.5 gap.
            patterns.Add("0, 0,0, 0,5, 12,-3,12,-3,.5,-6.5");
            patterns.Add("0, 0,0, 0,5, -33.5,.5,-3");
            patterns.Add("*ACAD_ISO14W100, Strich, drei Punkte");
            // Both lists sum to 25.5. The first draws its dots at 15 and 18.5 and leaves a gap
            // from 19 to 25.5; the second family's -22 gap places its dot at 22, giving the third
            // dot.
            patterns.Add("0, 0,0, 0,5, 12,-3,.5,-3,.5,-6.5");
            patterns.Add("0, 0,0, 0,5, -22,.5,-3");
            patterns.Add("*ACAD_ISO15W100, Zwei Striche, drei Punkte");
            // Both lists sum to 40.5: 12 + 3 + 12 + 3 + .5 + 10, and 33.5 + .5 + 3 + .5 + 3. The
            // second family places two dots, at 33.5 and 37, inside the first list's 10-long gap.
            patterns.Add("0, 0,0, 0,5, 12,-3,12,-3,.5,-10");
            patterns.Add("0, 0,0, 0,5, -33.5,.5,-3,.5,-3");
            patterns.Add(";;");
            patterns.Add(";; Ende der ACAD_ISO-Schraffurmusterdefinition");
            patterns.Add(";;");
            patterns.Add(";;  Schraffurmusterdefinition bez?glich JIS A 0150");
            patterns.Add(";;");
            patterns.Add("*JIS_LC_20, LC JIS A 0150(@20)");
            // Two continuous 45-degree families with the same spacing differ only by an x origin
            // of 0.4, so their lines lie 0.4·sin 45° ≈ 0.283 apart. The result is a narrow double
            // line every 20.
            patterns.Add("45,0,0,0,20");
            patterns.Add("45,.4,0,0,20");
            patterns.Add("*JIS_LC_20A, LC JIS A 0150(@20??)");
            patterns.Add("45,0,0,0,20");
            // Here the x offset is 1 instead of 0.4, so the double line is wider (about 0.707
            // apart) at the same spacing.
            patterns.Add("45,1,0,0,20");
            patterns.Add("*JIS_LC_8, LC JIS A 0150(@8)");
            patterns.Add("45,0,0,0,7.8");
            patterns.Add("45,.4,0,0,7.8");
            patterns.Add("*JIS_LC_8A, LC JIS A 0150(@8??)");
            patterns.Add("45,0,0,0,7.8");
            patterns.Add("45,1,0,0,7.8");
            patterns.Add("*JIS_RC_10, RC JIS A 0150(@10)");
            // Three 45-degree families with x origins 0, .725 and 1.45 form a triple line that
            // repeats every 10. The next pattern uses the same offsets with spacing 15.
            patterns.Add("45,0,0,0,10");
            patterns.Add("45,.725,0,0,10");
            patterns.Add("45,1.45,0,0,10");
            patterns.Add("*JIS_RC_15, RC JIS A 0150(@15)");
            patterns.Add("45,0,0,0,15");
            patterns.Add("45,.725,0,0,15");
            patterns.Add("45,1.45,0,0,15");
            patterns.Add("*JIS_RC_18, RC JIS A 0150(@18)");
            patterns.Add("45,0,0,0,18");
            patterns.Add("45,1,0,0,18");
            patterns.Add("45,2,0,0,18");
            patterns.Add("*JIS_RC_30, RC JIS A 0150(@30)");
            patterns.Add("45,0,0,0,30");
            patterns.Add("45,1,0,0,30");
            patterns.Add("45,2,0,0,30");
            patterns.Add("*JIS_STN_1E, STONE JIS A 0150(@1)");
            patterns.Add("45, 0, 0, 0, 1");
            // The second family has shift 0 and spacing 1 and draws 1, then skips .5, a period of
            // 1.5. It is the only broken line in this stone pattern.
            patterns.Add("45, .705, 0, 0,1, 1, -.5");
            patterns.Add("*JIS_STN_2.5, STONE JIS A 0150(@2.5)");
            patterns.Add("45, 0, 0, 0, 2.5");
            patterns.Add("45, 1.765, 0, 0,2.5, 1.2, -.5");
            patterns.Add("*JIS_WOOD, WOOD JIS A 0150");
            // A single continuous 45-degree family makes up the whole wood pattern. The ';;' entry
            // after it separates these patterns from the ones that follow.
            patterns.Add("45,0,0,0,.70710678");
            patterns.Add(";;");
            patterns.Add("*LINE, Parallele horizontale Linien");
            // LINE is the simplest form: one continuous horizontal family spaced 3.175.
            patterns.Add("0, 0, 0, 0, 3.175 ");
            patterns.Add("*MUDST, Schlamm und Sand");
            // The dash list is 6.35 drawn, 6.35 blank, dot, 6.35 blank, dot, 6.35 blank, a period
            // of 25.4. The extra spaces inside the entry must again be trimmed.
            patterns.Add("0, 0, 0, 12.7, 6.35, 6.35,      -6.35, 0, -6.35, 0, -6.35 ");
            patterns.Add("*NET, Gitter");
            // Continuous families at 0 and 90 degrees with equal 3.175 spacing make a square grid.
            // NET3 below adds a third family to form a 0-60-120 net.
            patterns.Add("0, 0, 0, 0, 3.175 ");
            patterns.Add("90, 0, 0, 0, 3.175 ");
            patterns.Add("*NET3, Netzmuster 0-60-120");
            patterns.Add("0, 0, 0, 0, 3.175 ");
            patterns.Add("60, 0, 0, 0, 3.175 ");
            patterns.Add("120, 0, 0, 0, 3.175 ");
            patterns.Add("*PLAST, Plastikmaterial");
            // PLAST and PLASTI share their first three families. PLASTI differs only by one more
            // continuous line at y 3.96875, so names that look alike still select different
            // geometry.
            patterns.Add("0, 0, 0, 0, 6.35 ");
            patterns.Add("0, 0, 0.79375, 0, 6.35 ");
            patterns.Add("0, 0, 1.5875, 0, 6.35 ");
            patterns.Add("*PLASTI, Plastikmaterial");
            patterns.Add("0, 0, 0, 0, 6.35 ");
            patterns.Add("0, 0, 0.79375, 0, 6.35 ");
            patterns.Add("0, 0, 1.5875, 0, 6.35 ");
            patterns.Add("0, 0, 3.96875, 0, 6.35 ");
            patterns.Add("*SACNCR, Beton");
            patterns.Add("45, 0, 0, 0, 2.38125 ");
            // The second family is dots only: a zero-length dot followed by a 2.38125 gap. It sits
            // 1.6838 along x from the continuous lines.
            patterns.Add("45, 1.6838, 0, 0, 2.38125, 0, -2.38125 ");
            patterns.Add("*SQUARE, Kleine ausgerichtete Quadrate");
            // Each family draws 3.175 and skips 3.175 with spacing 3.175. The horizontal and
            // vertical halves meet at the dash ends to outline small squares.
            patterns.Add("0, 0, 0, 0, 3.175, 3.175, -3.175 ");
            patterns.Add("90, 0, 0, 0, 3.175, 3.175, -3.175 ");
            patterns.Add("*STARS, Davidssterne");
            patterns.Add("0, 0, 0, 0, 5.4992613154, 3.175, -3.175 ");
            patterns.Add("60, 0, 0, 0, 5.4992613154, 3.175, -3.175 ");
            // The 120-degree family starts at 1.5875,2.7496306704. That places its dashes so the
            // three families cross as six-pointed stars instead of hexagons.
            patterns.Add("120, 1.5875, 2.7496306704, 0, 5.4992613154, 3.175, -3.175 ");
            patterns.Add("*STEEL, Stahl");
            patterns.Add("45, 0, 0, 0, 3.175 ");
            patterns.Add("45, 0, 1.5875, 0, 3.175 ");
            patterns.Add("*SWAMP, Sumpffl?che");
            // The horizontal marsh line draws 3.175 and skips 22.225, a period of 25.4. The
            // vertical strokes below each sum to 43.9940904724, twice their 21.9970452362 shift:
            // 1.5875 + 42.4065904724, and 1.27 + 42.7240904724.
            patterns.Add("0, 0, 0, 12.7, 21.9970452362, 3.175, -22.225 ");
            patterns.Add("90, 1.5875, 0, 21.9970452362, 12.7, 1.5875, -42.4065904724 ");
            patterns.Add("90, 1.984375, 0, 21.9970452362, 12.7, 1.27, -42.7240904724 ");
            patterns.Add("90, 1.190625, 0, 21.9970452362, 12.7, 1.27, -42.7240904724 ");
            // The 60- and 120-degree strokes start at x 2.38125 and 0.79375. They are 1.016 long
            // and leave a 24.384 gap, the same 25.4 period as the horizontal line.
            patterns.Add("60, 2.38125, 0, 12.7, 21.9970452362, 1.016, -24.384 ");
            patterns.Add("120, 0.79375, 0, 12.7, 21.9970452362, 1.016, -24.384 ");
            patterns.Add("*TRANS, W?rmeleitendes Material");
            patterns.Add("0, 0, 0, 0, 6.35 ");
            // TRANS alternates a continuous line with a broken one offset 3.175 in y, with dash
            // and gap both 3.175.
            patterns.Add("0, 0, 3.175, 0, 6.35, 3.175, -3.175 ");
            patterns.Add("*TRIANG, Gleichseitige Dreiecke");
            // All three triangle families draw 4.7625 and skip 4.7625 (period 9.525) with spacing
            // 8.2488919604. The horizontal family starts at -2.38125,4.1244459802 so its edges
            // close the triangles formed by the 60- and 120-degree lines.
            patterns.Add("60, 0, 0, 4.7625, 8.2488919604, 4.7625, -4.7625 ");
            patterns.Add("120, 0, 0, 4.7625, 8.2488919604, 4.7625, -4.7625 ");
            patterns.Add("0, -2.38125, 4.1244459802, 4.7625, 8.2488919604, 4.7625, -4.7625 ");
            patterns.Add("*ZIGZAG, Treppenmuster");
            // The horizontal dash runs from x 0 to 3.175, and the vertical family starts at x
            // 3.175. Each rise therefore begins where a tread ends, drawing steps.
            patterns.Add("0, 0, 0, 3.175, 3.175, 3.175, -3.175 ");
            patterns.Add("90, 3.175, 0, 3.175, 3.175, 3.175, -3.175");
            // This empty string becomes a blank line in the output. Any parser must accept empty
            // entries as well as comment entries.
            patterns.Add("");
            patterns.Add(";;  ");
            // This section header has no patterns after it, so the list ends in comment lines. Any
            // pattern added here must go after these entries and before the return, with its '*'
            // header followed by its family lines.
            patterns.Add(";;  Benutzerdefinierte Schraffurmuster");
            patterns.Add(";;  F?gen Sie alle selbstdefinierten Schraffurmuster zu diesem");
            patterns.Add(";;  Abschnitt der Datei hinzu, damit sie beim Aktualisieren");
            patterns.Add(";;  auf zuk?nftige AutoCAD-Versionen korrekt migriert werden.");
            patterns.Add(";;  Wenn in dieser Datei doppelte Schraffurmuster-Definitionen");
            patterns.Add(";;  gefunden werden, haben Eintr?ge im Abschnitt Benutzerdefinierte");
            patterns.Add(";;  Schraffurmuster Vorrang vor anderen Definitionen im oberen Teil der Datei.");
            patterns.Add(";;");
            // Returns the list just built. The caller holds the only reference to it, and no state
            // remains in the class afterwards.
            return patterns;

        }
    }
}
