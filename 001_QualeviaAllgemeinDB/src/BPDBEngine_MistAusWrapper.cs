/*
 * Breaks one SQL statement into clause fragments held in the wrapper's mvar fields. AnalyzeSQL
 * clears every fragment and normalises the text with SmartTrim. It picks a branch from the leading
 * keyword (SELECT, INSERT INTO, UPDATE or DELETE), then cuts clauses off the front of a working
 * copy from left to right; each stage leaves the copy starting at the keyword the next stage tests
 * for. On success it records the statement kind in mvarTyp and then calls WrapTablenames, so that
 * call sees the fragments just parsed. Any unrecognised shape returns false, with a system-modal
 * message box only when FM.bIstEntwicklungNET() is true.
 */
using Microsoft.VisualBasic;
using System;
using System.Windows.Forms;
using FM = Qualevia.Allgemein.DB.FunktionenNET;
using static Qualevia.Allgemein.DB.ModBpIniNET;

namespace Qualevia.Allgemein.DB
{
    public partial class BPDBEngine
    {
        private partial class clsMistAusWrapper
        {
            /// <summary>
            /// Returns true when sSQL was split and false otherwise. Keyword searches run on an
            /// uppercased copy, so matching ignores case, and most fragments are cut from that copy
            /// and so are stored in upper case; the exceptions keep the caller's casing and are
            /// noted where they occur. Each keyword is found at its first occurrence anywhere in
            /// the remaining text, whether or not it stands inside quotes or parentheses.
            /// </summary>
            private bool AnalyzeSQL( string sSQL )
            {
                string j = sSQL;
                // Every fragment is cleared before parsing, so after a false return the fields
                // hold only what this call set before the failing check, never values from an
                // earlier statement. mvarTyp is not cleared here and keeps its previous value when
                // parsing fails.
                mvarFelder = "";
                mvarTabellen = "";
                mvarBedingungen = "";
                mvarSortierung = "";
                mvarGruppierung = "";
                mvarWerte = "";
                mvarIntoTabellen = "";
                mvarInDatenbank = "";
                // The Out fragments are cleared here, and this method writes none of them
                // afterwards.
                mvarOutFelder = "";
                mvarOutTabellen = "";
                mvarOutBedingungen = "";
                mvarOutSortierung = "";
                mvarOutWerte = "";
                mvarOutIntoTabellen = "";
                mvarOutInDatenbank = "";
                mvarIsStruktur = false;

                // SmartTrim runs before any keyword test, so the prefix checks below see its
                // result rather than the raw argument.
                j = SmartTrim( j );

                if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( "SELECT" ) ) ) == "SELECT" )
                {
                    /* SELECT */
                    j = Strings.Trim( Strings.Mid( j, Strings.Len( "SELECT" ) + 1 ) );
                    // A SELECT needs " FROM " with blanks on both sides; without it the else
                    // branch at the end of this block rejects the statement.
                    if ( Strings.InStr( Strings.UCase( j ), " FROM ", CompareMethod.Binary ) > 0 )
                    {
                        // When " INTO " occurs, the field list ends there and j keeps the text
                        // from the blank before INTO onward, so the INTO prefix test below
                        // matches. Example: "A, B INTO X FROM T" gives mvarFelder "A, B" and j "
                        // INTO X FROM T".
                        if ( Strings.InStr( Strings.UCase( j ), " INTO ", CompareMethod.Binary ) > 0 )
                        {
                            mvarFelder = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " INTO ", CompareMethod.Binary ) - 1 ) );
                            j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " INTO ", CompareMethod.Binary ) );
                        }
                        else
                        {
                            mvarFelder = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " FROM ", CompareMethod.Binary ) - 1 ) );
                            // Adding the length of " FROM " moves past the whole keyword, so "A
                            // FROM T WHERE B=1" leaves j as "T WHERE B=1".
                            j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " FROM ", CompareMethod.Binary ) + Strings.Len( " FROM " ) );
                        }

                        if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( " INTO " ) ) ) == " INTO " )
                        {
                            // Mid from 6, the length of " INTO ", starts on the trailing blank,
                            // which Trim drops: " INTO X FROM T" becomes "X FROM T", and the next
                            // step sets mvarIntoTabellen to "X" and j to "T".
                            j = Strings.Trim( Strings.Mid( j, Strings.Len( " INTO " ) ) );
                            // An INTO target must be followed by FROM; otherwise the statement is
                            // rejected.
                            if ( Strings.InStr( Strings.UCase( j ), " FROM ", CompareMethod.Binary ) > 0 )
                            {
                                mvarIntoTabellen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " FROM ", CompareMethod.Binary ) - 1 ) );
                                j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " FROM ", CompareMethod.Binary ) + Strings.Len( " FROM " ) );
                            }
                            else
                            {
                                if ( FM.bIstEntwicklungNET() )
                                {
                                    Interaction.MsgBox( "Fehler beim Analysieren des SQLs:\r\n" + sSQL,
                                        MsgBoxStyle.SystemModal, "Design" );
                                }

                                return false;
                            }
                        }

                        // An INTO target may carry " IN <database>", which moves to
                        // mvarInDatenbank. InStr returns p, the blank before IN, so p+4 is the
                        // first character after " IN ": "T2 IN 'X'" gives mvarInDatenbank "'X'"
                        // and mvarIntoTabellen "T2". The text searched here is already uppercase.
                        if ( Strings.InStr( mvarIntoTabellen, " IN ", CompareMethod.Binary ) > 0 )
                        {
                            mvarInDatenbank = Strings.Trim( Strings.Mid( mvarIntoTabellen,
                                Strings.InStr( Strings.UCase( mvarIntoTabellen ), " IN ", CompareMethod.Binary ) + 4 ) );
                            mvarIntoTabellen = Left( mvarIntoTabellen,
                                Strings.InStr( Strings.UCase( mvarIntoTabellen ), " IN ", CompareMethod.Binary ) - 1 );
                            // vIn is the leading part of mvarInDatenbank whose length is the
                            // difference between it and FM.OhnePfad's result. On this INTO path a
                            // match with WinPfad for "Strukturen" only shows a development-mode
                            // message; mvarIsStruktur is not set here.
                            var vIn = Left( mvarInDatenbank,
                                Strings.Len( mvarInDatenbank ) - Strings.Len( FM.OhnePfad( mvarInDatenbank, false ) ) );
                            string sStruktur = "Strukturen";
                            bool bOption = false;
                            if ( vIn == WinPfad( ref sStruktur, ref bOption ) )
                            {
                                if ( FM.bIstEntwicklungNET() )
                                {
                                    _ = Interaction.MsgBox(
                                        "Hier ist noch was zu tun!!!! Struktur in 'IN' für 'INTO' Klausel" );
                                }
                            }
                        }

                        // The table list ends at the first clause found, checked in the order
                        // WHERE, GROUP BY, ORDER BY, IN; this order decides the cut when several
                        // occur. j keeps the text from the match onward, so for WHERE and IN it
                        // starts with the leading blank the later prefix tests expect, while GROUP
                        // BY and ORDER BY are searched without blanks and j starts on the keyword
                        // itself.
                        if ( Strings.InStr( Strings.UCase( j ), " WHERE ", CompareMethod.Binary ) > 0 )
                        {
                            mvarTabellen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " WHERE ", CompareMethod.Binary ) - 1 ) );
                            j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " WHERE ", CompareMethod.Binary ) );
                        }
                        else if ( Strings.InStr( Strings.UCase( j ), "GROUP BY", CompareMethod.Binary ) > 0 )
                        {
                            mvarTabellen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), "GROUP BY", CompareMethod.Binary ) - 1 ) );
                            j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), "GROUP BY", CompareMethod.Binary ) );
                        }
                        else if ( Strings.InStr( Strings.UCase( j ), "ORDER BY", CompareMethod.Binary ) > 0 )
                        {
                            mvarTabellen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), "ORDER BY", CompareMethod.Binary ) - 1 ) );
                            j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), "ORDER BY", CompareMethod.Binary ) );
                        }
                        else if ( Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) > 0 )
                        {
                            // An IN with no WHERE, GROUP BY or ORDER BY anywhere after the tables
                            // marks the database clause; j then starts with " IN " for the test
                            // near the end.
                            mvarTabellen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) - 1 ) );
                            j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) );
                        }
                        else
                        {
                            // With no further clause, the rest is the table list. Unlike the other
                            // branches it is not uppercased here, and j is emptied so no later
                            // stage matches.
                            mvarTabellen = Strings.Trim( j );
                            j = "";
                        }

                        // Strips a quoted " IN '...'" database part left inside the table text,
                        // keeping what follows its closing quote. Example: "T1 IN 'D.MDB' AS A"
                        // gives vIn "D.MDB' AS A", the text after its first quote is " AS A", and
                        // the result is "T1 AS A". This arises when IN precedes WHERE, GROUP BY or
                        // ORDER BY, because those are checked first.
                        if ( Strings.InStr( mvarTabellen, " IN '", CompareMethod.Binary ) > 0 )
                        {
                            var vIn = Strings.Mid( mvarTabellen,
                                Strings.InStr( Strings.UCase( mvarTabellen ), " IN '", CompareMethod.Binary ) + 5 );
                            mvarTabellen = Left( mvarTabellen, Strings.InStr( Strings.UCase( mvarTabellen ), " IN '", CompareMethod.Binary ) - 1 ) + Strings.Mid( vIn, Strings.InStr( vIn, "'", CompareMethod.Binary ) + 1 );
                        }

                        if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( " WHERE " ) ) ) == " WHERE " )
                        {
                            // Mid from 7, the length of " WHERE ", starts on the trailing blank,
                            // so " WHERE A=1" becomes "A=1" after Trim.
                            j = Strings.Trim( Strings.Mid( j, Strings.Len( " WHERE " ) ) );
                            if ( Strings.InStr( Strings.UCase( j ), "GROUP BY", CompareMethod.Binary ) > 0 )
                            {
                                mvarBedingungen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), "GROUP BY", CompareMethod.Binary ) - 1 ) );
                                j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), "GROUP BY", CompareMethod.Binary ) );
                            }
                            else if ( Strings.InStr( Strings.UCase( j ), "ORDER BY", CompareMethod.Binary ) > 0 )
                            {
                                mvarBedingungen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), "ORDER BY", CompareMethod.Binary ) - 1 ) );
                                j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), "ORDER BY", CompareMethod.Binary ) );
                            }
                            else if ( Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) > 0 )
                            {
                                // For an IN list the condition is the uppercased text before IN
                                // plus the original-case text from IN onward: "a=1 and b in (1,2)"
                                // gives "A=1 AND B in (1,2)". j is not shortened, and as it starts
                                // with the condition text, none of the GROUP BY, ORDER BY or IN
                                // prefix tests below match.
                                if ( Strings.InStr( Strings.UCase( j ), " IN (", CompareMethod.Binary ) > 0 )
                                {
                                    mvarBedingungen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) - 1 ) );
                                    mvarBedingungen = mvarBedingungen + Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) );
                                }
                                else
                                {
                                    // An IN not followed by "(" is taken as the database clause:
                                    // the condition stops before it and j starts at " IN ".
                                    mvarBedingungen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) - 1 ) );
                                    j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) );
                                }
                            }
                            else
                            {
                                // No further clause: the whole rest is the condition, in the
                                // caller's casing, and j is emptied.
                                mvarBedingungen = Strings.Trim( j );
                                j = "";
                            }
                        }

                        // The grouping runs to ORDER BY, else to an IN clause, else to the end of
                        // the text, and is stored uppercased.
                        if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( "GROUP BY" ) ) ) == "GROUP BY" )
                        {
                            // "GROUP BY" and "ORDER BY" are both eight characters, so skipping by
                            // the length of "ORDER BY" plus one drops exactly the GROUP BY
                            // keyword.
                            j = Strings.Trim( Strings.Mid( j, Strings.Len( "ORDER BY" ) + 1 ) );
                            if ( Strings.InStr( Strings.UCase( j ), "ORDER BY", CompareMethod.Binary ) > 0 )
                            {
                                mvarGruppierung = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), "ORDER BY", CompareMethod.Binary ) - 1 ) );
                                j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), "ORDER BY", CompareMethod.Binary ) );
                            }
                            else if ( Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) > 0 )
                            {
                                mvarGruppierung = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) - 1 ) );
                                j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) );
                            }
                            else
                            {
                                mvarGruppierung = Strings.Trim( j );
                                j = "";
                            }
                        }

                        // Sorting runs to an IN clause or to the end; Mid from 9 drops the
                        // eight-character ORDER BY keyword.
                        if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( "ORDER BY" ) ) ) == "ORDER BY" )
                        {
                            j = Strings.Trim( Strings.Mid( j, Strings.Len( "ORDER BY" ) + 1 ) );
                            if ( Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) > 0 )
                            {
                                mvarSortierung = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) - 1 ) );
                                j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " IN ", CompareMethod.Binary ) );
                            }
                            else
                            {
                                mvarSortierung = Strings.Trim( j );
                                j = "";
                            }
                        }

                        // Trailing database clause: Mid from 4, the length of " IN ", starts on
                        // the blank after IN, so " IN 'D.MDB'" leaves "'D.MDB'", stored with its
                        // quotes and original casing.
                        if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( " IN " ) ) ) == " IN " )
                        {
                            j = Strings.Trim( Strings.Mid( j, Strings.Len( " IN " ) ) );
                            mvarInDatenbank = j;
                            // vIn is the leading part of mvarInDatenbank that FM.OhnePfad's result
                            // does not cover, measured by the difference in lengths, with single
                            // quotes removed. When it equals WinPfad for "Strukturen",
                            // mvarIsStruktur is set. WinPfad takes both arguments by ref, hence
                            // the local variables.
                            var vIn = Strings.Replace( Left( mvarInDatenbank,
                                Strings.Len( mvarInDatenbank ) - Strings.Len( FM.OhnePfad( mvarInDatenbank, false ) ) ), "'", "" );
                            string sStruktur = "Strukturen";
                            bool bOption = false;
                            if ( vIn == WinPfad( ref sStruktur, ref bOption ) )
                            {
                                mvarIsStruktur = true;
                            }
                        }

                        // mvarTyp 1 marks SELECT; the INSERT, UPDATE and DELETE branches set 2, 3
                        // and 4. WrapTablenames runs only after a successful parse and after
                        // mvarTyp is set.
                        mvarTyp = 1;
                        WrapTablenames();
                    }
                    else
                    {
                        // Every failure path follows this pattern: a message box only in
                        // development mode, then false to the caller.
                        if ( FM.bIstEntwicklungNET() )
                        {
                            Interaction.MsgBox( "Fehler beim Analysieren des SQLs:\r\n" + sSQL,
                                MsgBoxStyle.SystemModal, "Design" );
                        }

                        return false;
                    }
                }
                else if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( "INSERT INTO" ) ) ) ==
                          "INSERT INTO" )
                {
                    /* INSERT */
                    j = Strings.Trim( Strings.Mid( j, Strings.Len( "INSERT INTO" ) + 1 ) );
                    // INSERT: the table is the uppercased text before the first "(". Without any
                    // "(" mvarTabellen stays empty and the next check rejects the statement.
                    // Example: "T (A,B) VALUES (1,2)" gives mvarTabellen "T" and j "(A,B) VALUES
                    // (1,2)".
                    if ( Strings.InStr( Strings.UCase( j ), "(", CompareMethod.Binary ) > 0 )
                    {
                        mvarTabellen = Strings.Trim( Left( Strings.UCase( j ),
                            Strings.InStr( Strings.UCase( j ), "(", CompareMethod.Binary ) - 1 ) );
                        j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), "(", CompareMethod.Binary ) );
                    }
                    // The & on two bools evaluates both sides. The column list runs to the first
                    // ")", so "A,B) VALUES (1,2)" gives mvarFelder "A,B" and leaves j as " VALUES
                    // (1,2)".
                    if ( Strings.UCase( Left( Strings.UCase( j ), 1 ) ) == "(" &
                         Strings.InStr( Strings.UCase( j ), ")", CompareMethod.Binary ) > 0 )
                    {
                        j = Strings.Mid( j, 2 );
                        mvarFelder = Left( Strings.UCase( j ),
                            Strings.InStr( Strings.UCase( j ), ")", CompareMethod.Binary ) - 1 );
                        j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), ")", CompareMethod.Binary ) + 1 );
                        // The first eight characters must equal " VALUES ", so exactly one blank
                        // has to stand on each side of VALUES; a form such as INSERT ... SELECT is
                        // rejected here.
                        if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( " VALUES " ) ) ) == " VALUES " )
                        {
                            j = Strings.Trim( Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " VALUES ", CompareMethod.Binary ) + Strings.Len( " VALUES " ) ) );
                            if ( Strings.UCase( Left( Strings.UCase( j ), 1 ) ) == "(" &
                                 Strings.InStr( Strings.UCase( j ), ")", CompareMethod.Binary ) > 0 )
                            {
                                j = Strings.Mid( j, 2 );
                                // Values run to the last ")" found by InStrRev and keep their
                                // original casing, so nested parentheses survive: "(1, NOW())"
                                // gives mvarWerte "1, NOW()".
                                mvarWerte = Left( j,
                                    Strings.InStrRev( Strings.UCase( j ), ")", -1, CompareMethod.Binary ) - 1 );
                            }
                            else
                            {
                                if ( FM.bIstEntwicklungNET() )
                                {
                                    Interaction.MsgBox( "Fehler beim Analysieren des SQLs:\r\n" + sSQL,
                                        MsgBoxStyle.SystemModal, "Design" );
                                }

                                return false;
                            }
                        }
                        else
                        {
                            if ( FM.bIstEntwicklungNET() )
                            {
                                Interaction.MsgBox( "Fehler beim Analysieren des SQLs:\r\n" + sSQL,
                                    MsgBoxStyle.SystemModal, "Design" );
                            }

                            return false;
                        }
                    }
                    else
                    {
                        if ( FM.bIstEntwicklungNET() )
                        {
                            Interaction.MsgBox( "Fehler beim Analysieren des SQLs:\r\n" + sSQL,
                                MsgBoxStyle.SystemModal, "Design" );
                        }

                        return false;
                    }

                    mvarTyp = 2;
                    WrapTablenames();
                }
                else if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( "UPDATE" ) ) ) == "UPDATE" )
                {
                    /* UPDATE */
                    j = Strings.Trim( Strings.Mid( j, Strings.Len( "UPDATE" ) + 1 ) );
                    // UPDATE requires " SET "; the table is the uppercased text before it.
                    if ( Strings.InStr( Strings.UCase( j ), " SET ", CompareMethod.Binary ) > 0 )
                    {
                        mvarTabellen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " SET ", CompareMethod.Binary ) - 1 ) );
                        j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " SET ", CompareMethod.Binary ) + Strings.Len( " SET " ) );
                        if ( Strings.InStr( Strings.UCase( j ), " WHERE ", CompareMethod.Binary ) > 0 )
                        {
                            // Assignments are cut from j itself, not its uppercased copy, so
                            // values keep their case: "T SET N='x' WHERE Id=3" gives mvarTabellen
                            // "T", mvarFelder "N='x'" and mvarBedingungen "Id=3". Everything after
                            // WHERE becomes the condition; UPDATE has no ORDER BY or IN stage.
                            mvarFelder = Strings.Trim( Left( j, Strings.InStr( Strings.UCase( j ), " WHERE ", CompareMethod.Binary ) - 1 ) );
                            j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " WHERE ", CompareMethod.Binary ) );
                        }
                        else
                        {
                            mvarFelder = Strings.Trim( j );
                            j = "";
                        }

                        if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( " WHERE " ) ) ) == " WHERE " )
                        {
                            j = Strings.Trim( Strings.Mid( j, Strings.Len( " WHERE " ) ) );
                            mvarBedingungen = Strings.Trim( j );
                            j = "";
                        }
                    }
                    else
                    {
                        if ( FM.bIstEntwicklungNET() )
                        {
                            Interaction.MsgBox( "Fehler beim Analysieren des SQLs:\r\n" + sSQL,
                                MsgBoxStyle.SystemModal, "Design" );
                        }

                        return false;
                    }

                    mvarTyp = 3;
                    WrapTablenames();
                }
                else if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( "DELETE" ) ) ) == "DELETE" )
                {
                    /* DELETE */
                    j = Strings.Trim( Strings.Mid( j, Strings.Len( "DELETE" ) + 1 ) );
                    // DELETE looks for "FROM " without a leading blank, so "DELETE FROM T" matches
                    // after the trim; anything between DELETE and FROM is dropped.
                    if ( Strings.InStr( Strings.UCase( j ), "FROM ", CompareMethod.Binary ) > 0 )
                    {
                        j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), "FROM ", CompareMethod.Binary ) + Strings.Len( "FROM " ) );
                        if ( Strings.InStr( Strings.UCase( j ), " WHERE ", CompareMethod.Binary ) > 0 )
                        {
                            // Tables are uppercased, while the condition after WHERE keeps the
                            // caller's casing, as in UPDATE.
                            mvarTabellen = Strings.Trim( Left( Strings.UCase( j ), Strings.InStr( Strings.UCase( j ), " WHERE ", CompareMethod.Binary ) - 1 ) );
                            j = Strings.Mid( j, Strings.InStr( Strings.UCase( j ), " WHERE ", CompareMethod.Binary ) );
                        }
                        else
                        {
                            mvarTabellen = Strings.Trim( j );
                            j = "";
                        }

                        if ( Strings.UCase( Left( Strings.UCase( j ), Strings.Len( " WHERE " ) ) ) == " WHERE " )
                        {
                            j = Strings.Trim( Strings.Mid( j, Strings.Len( " WHERE " ) ) );
                            mvarBedingungen = Strings.Trim( j );
                            j = "";
                        }
                    }
                    else
                    {
                        if ( FM.bIstEntwicklungNET() )
                        {
                            Interaction.MsgBox( "Fehler beim Analysieren des SQLs:\r\n" + sSQL,
                                MsgBoxStyle.SystemModal, "Design" );
                        }

                        return false;
                    }

                    mvarTyp = 4;
                    WrapTablenames();
                }
                else
                {
                    // Any other leading keyword is rejected.
                    if ( FM.bIstEntwicklungNET() )
                    {
                        Interaction.MsgBox( "Fehler beim Analysieren des SQLs:\r\n" + sSQL,
                            MsgBoxStyle.SystemModal, "Design" );
                    }

                    return false;
                }

                // Reached only through the four branches that set mvarTyp and called
                // WrapTablenames.
                return true;
            }
        }
    }
}
