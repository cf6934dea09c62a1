/*
 * Models a 48-card trick-taking game with four suits of twelve values. GameContext holds per-game
 * state, Carta gives each card a suit, value, key and point score, and Regles builds the deck,
 * finds a trick's winner and lists which cards of a hand may be played. Guanya and CartesValides
 * both read a trick as a list in play order with index 0 as the lead card. CartesValides takes the
 * current winner as an index into that list, the same form Guanya returns, and needs the trick to
 * hold at least the lead card.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Joc
{
    /// <summary>
    /// Holds game state as public fields with no logic; lists start empty and arrays at fixed
    /// sizes, so callers fill everything in.
    /// </summary>
    public class GameContext
    {
        public int          Idpartida;
        public int          UserKey;
        public int          Trumfo;
        public int          Trumfador;
        public bool         Directe;
        public int          Dobles;
        public int          Posicio;
        public bool         Obligada;
        public int          N_dat;
        public int          renunciador;
        public bool         Campionat;
        public int          Max_dats;
        public List<Carta>  Ma         = [];
        public int[]        qui_dobla  = new int[3];
        public List<(int, List<Carta>)> bases       = [];
        public List<(int, (int, string))> Jugadors  = [];
        public int[,]       Puntuacio  = new int[2,2];

        public GameContext()
        {
        }
    }

    // ============================================================
    //  Carta — representació d'una carta del joc
    // ============================================================
    public class Carta : IComparable<Carta>
    {
        public int KeyCarta { get; }
        public int Pal      { get; }
        public int Valor    { get; }
        public int Punts    { get; }
        public string Nom   { get; }

        public Carta(int pal, int valor, string nom)
        {
            // Suits 0–3 and values 0–11 give keys 0–47, the same slot CrearBaralla uses; e.g. suit
            // 2, value 5 gives 29.
            KeyCarta = pal * 12 + valor;
            Pal      = pal;
            Valor    = valor;
            // Only values 7–11 score, 1 to 5 points (Sota 1 up to Manilla 5 by CrearBaralla's
            // names); all lower values score 0.
            Punts    = (valor > 6) ? valor - 6 : 0;
            Nom      = nom;
        }

        /// <summary>
        /// Reads other.Pal directly, so a null argument throws; sorting a hand with it groups by
        /// suit with the lowest value first.
        /// </summary>
        public int CompareTo(Carta other)
        {
            int c = Pal.CompareTo(other.Pal);
            if (c != 0) return c;
            return Valor.CompareTo(other.Valor); 
        }

        //  CompareTo: ordena per pal i després per valor
        //  GuanyaA:   true si aquesta carta guanya a l'altra, tenint en compte el triomf
        public bool GuanyaA(Carta altra, int palTrumfo)
        {
            // Ignores the lead suit: a non-trump card of another suit loses even to an off-suit
            // card, and a trump only loses to a higher trump.
            if (Pal == altra.Pal) return Valor > altra.Valor;
            if (Pal == palTrumfo) return true;   // carta de triomf mata qualsevol altra
            return false; 
        }
    }

    // ============================================================
    //  Regles — mètodes purs del joc
    // ============================================================
    public static class Regles
    {
        // -------- generació de la baralla (48 cartes) -------------
        public static void CrearBaralla(Carta[] Baralla)
        {
            // Both switches cover every suit and value, so nom is fully rebuilt each pass and
            // never keeps a previous card's name.
            string nom = "";
            int i;
            for (int pal = 0; pal < 4; pal++)
            {
                for (int valor = 0; valor < 12; valor++)
                {
                    switch (valor)
                    {
                        case 0: nom = "dos "; break;
                        case 1: nom = "tres "; break;
                        case 2: nom = "quatre "; break;
                        case 3: nom = "cinc "; break;
                        case 4: nom = "sis "; break;
                        case 5: nom = "set "; break;
                        case 6: nom = "vuit "; break;
                        case 7: nom = "Sota "; break;
                        case 8: nom = "Cavall "; break;
                        case 9: nom = "Rei "; break;
                        case 10: nom = "As "; break;
                        case 11: nom = "Manilla "; break;
                    }
                    switch (pal)
                    {
                        case 0: nom += "d'oro";  break;
                        case 1: nom += "de copa"; break;
                        case 2: nom += "d'espasa"; break;
                        case 3: nom += "de basto"; break;
                    }
                    // Baralla needs at least 48 slots, and each card lands at its own KeyCarta.
                    i = pal * 12 + valor;
                    Baralla[i] = new Carta(pal, valor, nom);
                }
            }
        }

        // -------- guanyador d'una basa -------------
        public static int Guanya(List<Carta> basa, int palTriomf)
        {
            // An empty or one-card trick returns 0.
            int guanyant = 0;
            for (int i = 1; i < basa.Count; i++)
            {
                if (basa[i].Pal == basa[guanyant].Pal)
                {
                    if (basa[i].Valor > basa[guanyant].Valor) guanyant = i;
                }
                else if (basa[i].Pal == palTriomf)
                {
                    guanyant = i;
                }
            }
            return guanyant;
        }

        // -------- retorna les posicions de la ma que poden jugar ---------
        public static int[] CartesValides(List<Carta> hand, List<Carta> basa,
                                       int PosicioGuanyant, int palTriomf, bool obligada)
        {
            List<int> valides = [];
            // The player about to play sits at index basa.Count, so equal parity means the winner
            // is the partner; with 2 cards down and the winner at 0, 0 and 2 match.
            bool parellGuanyant = (PosicioGuanyant % 2) == (basa.Count % 2);

            // Té ma del pal de sortida?
            bool tePalSortida = hand.Any(c => c.Pal == basa[0].Pal);

            if (tePalSortida)
            {
                if (parellGuanyant) // no cal fer força
                {
                    // With obligada the first lead-suit card in hand order is always allowed, and
                    // further ones only if they carry points or beat a winner of the same suit.
                    for (int i = 0; i < hand.Count; i++)
                        if (hand[i].Pal == basa[0].Pal)
                            if (!obligada || valides.Count == 0 || hand[i].Punts > 0
                                || (basa[PosicioGuanyant].Pal == hand[i].Pal && hand[i].Valor > basa[PosicioGuanyant].Valor))
                                valides.Add(i);
                }
                else // parella contrària-- HA DE FER FORÇA
                {
                    // Primer: s'ha de superar la carta que està guanyant
                    for (int i = 0; i < hand.Count; i++)
                        if (hand[i].Pal == basa[0].Pal && basa[PosicioGuanyant].Pal == basa[0].Pal
                            && hand[i].Valor > basa[PosicioGuanyant].Valor)
                            valides.Add(i);

                    if (valides.Count > 0) return valides.ToArray();

                    // No pot superar? Cartes lliures
                    for (int i = 0; i < hand.Count; i++)
                        if (hand[i].Pal == basa[0].Pal) {valides.Add(i); if (obligada) return valides.ToArray();}
                }
            }
            else // no té del pal de sortida
            {
                if (parellGuanyant)
                {
                    if (!obligada) return Enumerable.Range(0, hand.Count).ToArray();  // qualsevol carta és vàlida

                    // Descartem amb la carta més baixa de cada pal
                    for (int pal = 0; pal < 4; pal++)
                    {
                        // Per suit the first card in hand order is always allowed, plus any point
                        // card, plus trumps except when three cards are down, the second was a
                        // trump and this trump is not higher.
                        bool mes_baix = true; // Tractem de forçar descartar amb el puntualje més baix.
                        for (int i = 0; i < hand.Count; i++)
                        {
                            if (hand[i].Pal == pal)
                            {
                                if (mes_baix || hand[i].Punts > 0 || (hand[i].Pal == palTriomf && (basa.Count != 3 || basa[1].Pal != palTriomf || hand[i].Valor > basa[1].Valor)))
                                {
                                    mes_baix = false;
                                    valides.Add(i);
                                }
                            }
                        }
                    }
                    return valides.ToArray();
                }
                else // no guanyen els companys doncs tracten de guanyar la baza amb triomfs
                {
                    // Without obligada and with no trump in hand, any card may be played.
                    if (!obligada && !hand.Any(c => c.Pal == palTriomf))
                        return Enumerable.Range(0, hand.Count).ToArray();

                    for (int i = 0; i < hand.Count; i++)
                        if (hand[i].Pal == palTriomf)
                            if (basa[PosicioGuanyant].Pal != palTriomf || hand[i].Valor > basa[PosicioGuanyant].Valor)
                                valides.Add(i);

                    if (valides.Count > 0) return valides.ToArray();
                    if (!obligada) return Enumerable.Range(0, hand.Count).ToArray();

                    // no pot guanyar la baza amb un triomf cal aportar 
                    for (int pal = 0; pal < 4; pal++)
                    {
                        bool mes_baix = true;
                        for (int i = 0; i < hand.Count; i++)
                        {
                            if (hand[i].Pal == pal)
                            {
                                // Per suit the first card in hand order is allowed; point cards
                                // are added only when the lead card is the only card played.
                                if (mes_baix || (hand[i].Punts > 0 && basa.Count == 1)) // només s'aporten punts quan només s'ha jugat la carta de sortida
                                {
                                    mes_baix = false;
                                    valides.Add(i);
                                }
                            }
                        }
                    }
                    return valides.ToArray();
                }
            }
            // Reached only from the branches where the hand holds the lead suit.
            return valides.ToArray();
        }
    }
}
