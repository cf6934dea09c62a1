using System.Collections.Generic;
using System.Linq;
using Joc;
using Xunit;

// The card rules that the client's table runs through Joc.Regles.
public class ReglesTests
{
    private const int Basto = 3; // trump in every trick below

    private static readonly Carta[] Baralla = Nova();

    private static Carta[] Nova()
    {
        var baralla = new Carta[48];
        Regles.CrearBaralla(baralla);
        return baralla;
    }

    // Cards by key: pal * 12 + valor (0 dos ... 7 Sota, 8 Cavall, 9 Rei, 10 As, 11 Manilla).
    private static List<Carta> C(params int[] keys) => keys.Select(k => Baralla[k]).ToList();

    private static int[] Valides(int[] ma, int[] basa, bool obligada) =>
        Regles.CartesValides(C(ma), C(basa), Regles.Guanya(C(basa), Basto), Basto, obligada);

    [Fact]
    public void CrearBaralla_Makes48CardsKeyedByPalAndValorWithTheirPoints()
    {
        Assert.Equal(Enumerable.Range(0, 48), Baralla.Select(c => c.KeyCarta));
        Assert.All(Baralla, c => Assert.Equal(c.KeyCarta, c.Pal * 12 + c.Valor));
        Assert.Equal(new[] { 0, 0, 0, 0, 0, 0, 0, 1, 2, 3, 4, 5 }, Baralla.Take(12).Select(c => c.Punts));
        Assert.Equal(60, Baralla.Sum(c => c.Punts));
        Assert.Equal("Manilla d'oro", Baralla[11].Nom);
        Assert.Equal("dos de basto", Baralla[36].Nom);
    }

    [Fact]
    public void Guanya_HigherCardOfTheLeadOrAnyTrumpTakesTheTrick()
    {
        Assert.Equal(1, Regles.Guanya(C(5, 7, 6), Basto));      // higher oro
        Assert.Equal(0, Regles.Guanya(C(5, 23, 35), Basto));    // other suits never win
        Assert.Equal(2, Regles.Guanya(C(5, 11, 36), Basto));    // lowest trump beats the Manilla
        Assert.Equal(3, Regles.Guanya(C(5, 40, 11, 44), Basto)); // higher trump over trump
        Assert.Equal(0, Regles.Guanya(C(), Basto));
    }

    [Fact]
    public void GuanyaAAndCompareTo_OrderBySuitThenValueWithTrumpOnTop()
    {
        Assert.True(Baralla[7].GuanyaA(Baralla[5], Basto));
        Assert.False(Baralla[23].GuanyaA(Baralla[5], Basto));
        Assert.True(Baralla[36].GuanyaA(Baralla[11], Basto));
        Assert.False(Baralla[11].GuanyaA(Baralla[36], Basto));
        Assert.True(Baralla[11].CompareTo(Baralla[12]) < 0);
        Assert.True(Baralla[7].CompareTo(Baralla[5]) > 0);
        Assert.Equal(0, Baralla[7].CompareTo(Nova()[7]));
    }

    [Fact]
    public void CartesValides_AgainstTheOpponentsTheLeadSuitMustBeBeatenWhenItCan()
    {
        Assert.Equal(new[] { 1, 2 }, Valides(new[] { 2, 7, 9, 12 }, new[] { 5 }, false));
        Assert.Equal(new[] { 1, 2 }, Valides(new[] { 2, 7, 9, 12 }, new[] { 5 }, true));
        // Cannot beat the As: any oro, or with obligada the first one only.
        Assert.Equal(new[] { 0, 1 }, Valides(new[] { 2, 7, 12 }, new[] { 10 }, false));
        Assert.Equal(new[] { 0 }, Valides(new[] { 2, 7, 12 }, new[] { 10 }, true));
        // A trump is winning: following suit cannot beat it.
        Assert.Equal(new[] { 0, 1 }, Valides(new[] { 2, 9, 12 }, new[] { 5, 36 }, false));
    }

    [Fact]
    public void CartesValides_WithThePartnerWinningObligadaKeepsTheFirstPointsAndHigherCards()
    {
        var ma = new[] { 0, 1, 7, 6, 15 };
        Assert.Equal(new[] { 0, 1, 2, 3 }, Valides(ma, new[] { 5, 12 }, false));
        Assert.Equal(new[] { 0, 2, 3 }, Valides(ma, new[] { 5, 12 }, true));
    }

    [Fact]
    public void CartesValides_WithoutTheLeadSuitAndThePartnerWinning()
    {
        var ma = new[] { 13, 14, 24, 27, 36, 37 };
        Assert.Equal(Enumerable.Range(0, 6), Valides(ma, new[] { 5, 12 }, false));
        // Obligada: the first card of each suit, point cards and trumps.
        Assert.Equal(new[] { 0, 2, 4, 5 }, Valides(ma, new[] { 5, 12 }, true));
        // Fourth card: no lower trump over the partner's winning trump.
        Assert.Equal(new[] { 0, 1 }, Valides(new[] { 13, 36, 38 }, new[] { 5, 45, 2 }, true));
    }

    [Fact]
    public void CartesValides_WithoutTheLeadSuitAgainstTheOpponents()
    {
        Assert.Equal(new[] { 0, 1 }, Valides(new[] { 13, 35 }, new[] { 5 }, false));
        // A trump that wins is due, obligada or not.
        Assert.Equal(new[] { 1, 2 }, Valides(new[] { 13, 36, 40 }, new[] { 5 }, false));
        Assert.Equal(new[] { 1, 2 }, Valides(new[] { 13, 36, 40 }, new[] { 5 }, true));
        // The winning trump cannot be beaten: anything, or with obligada the lowest of each
        // suit, points only while the lead is alone.
        Assert.Equal(new[] { 0, 1, 2 }, Valides(new[] { 13, 19, 36 }, new[] { 5, 45 }, false));
        Assert.Equal(new[] { 0, 2 }, Valides(new[] { 13, 19, 36 }, new[] { 5, 45 }, true));
        Assert.Equal(new[] { 0, 1 }, Valides(new[] { 13, 19 }, new[] { 5 }, true));
    }
}
