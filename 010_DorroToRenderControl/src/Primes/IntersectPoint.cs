/*
 * Outcomes of an intersection test, with separate None and Fail results.
 */
namespace DorroTo.RenderControl.Primes {
    public enum IntersectPoint {
        OnOne,
        OnTwo,
        OnBoth,
        None,
        Fail
    }
}
