/*
 * Negative error codes thrown as COMException codes and mapped to localized messages.
 */
namespace MidaTra.AldetiaRewrite
{
    public enum CYErr
    {
        E_SENSORLOST = -2147211196,

        E_AXISLOCKED = -2147211195,

        E_CENTERINGIMPOSSIBLE = -2147211193,

        E_INOPSCAN = -2147211192,
    }
}
