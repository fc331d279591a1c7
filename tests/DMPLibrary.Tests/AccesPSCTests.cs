/*
 * Checks that the PSC token answer is parsed when its JSON has spaces after the colons. It also
 * checks that the access token's expiry comes from the exp claim in the token's payload, in local
 * time.
 */
using System;
using System.Text;
using LordeRia;
using Xunit;

public class AccesPSCTests {
    /// <summary>
    /// Builds a three-part dotted token whose middle part is base64url JSON carrying exp and sub:
    /// padding is trimmed, '+' becomes '-' and '/' becomes '_'.
    /// </summary>
    static string Jeton(long exp) {
        string charge = Convert.ToBase64String(Encoding.UTF8.GetBytes("{\"exp\": " + exp + ", \"sub\": \"810001234567\"}"))
            .TrimEnd('=').Replace('+', '-').Replace('/', '_');
        return "eyJhbGciOiJSUzI1NiJ9." + charge + ".c2lnbmF0dXJl";
    }

    [Fact]
    public void ReadsTheTokensOfAnAnswerWrittenWithSpaces() {
        long exp = DateTimeOffset.UtcNow.AddHours(1).ToUnixTimeSeconds();
        string acces = Jeton(exp), rafraichissement = Jeton(exp + 3600);

        accesPSC.tokenPSC jetons = accesPSC.getTokensFromJson(
            "{\"access_token\": \"" + acces + "\", \"expires_in\": 3600, \"refresh_token\": \"" + rafraichissement + "\", \"token_type\": \"Bearer\"}");

        Assert.NotNull(jetons);
        Assert.Equal(acces, jetons.AccessTokenPSCBase64);
        Assert.Equal(rafraichissement, jetons.RefreshTokenPSCBase64);
        // The expected expiry is the access token's exact exp second, not the expires_in field.
        Assert.Equal(DateTimeOffset.FromUnixTimeSeconds(exp).LocalDateTime, jetons.expirationAccessToken);
    }
}
