/*
 * Progress callback whose result goes through FAILED; a failing code raises ACT_ABORT.
 */
namespace MidaTra.AldetiaRewrite
{
    public interface ICYProgress
    {
        int OnProgress();
    }
}
