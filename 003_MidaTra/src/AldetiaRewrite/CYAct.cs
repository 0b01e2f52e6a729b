/*
 * Action codes: ACT_CONTINUE is zero, and ACT_ABORT is raised when progress cancels.
 */
namespace MidaTra.AldetiaRewrite
{
    public enum CYAct
    {
        ACT_ABORT = -2147467260,

        ACT_CONTINUE = 0,
    }
}
