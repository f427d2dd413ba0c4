/*
 * Chooses a line end; NotSet is zero, so a default EndPoint means none chosen.
 */
namespace DorroTo.RenderControl.Primes {
    public enum EndPoint {
        NotSet,
        Start,
        End
    }
}
