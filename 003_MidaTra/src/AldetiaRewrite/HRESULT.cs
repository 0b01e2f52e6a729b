/*
 * Local result codes with S_OK as zero; progress callback results are cast here.
 */
namespace MidaTra.AldetiaRewrite
{
    public enum HRESULT
    {
        S_OK = 0,

        S_FALSE = 1,

        E_NOTIMPL = 2,

        E_INVALIDARG = 3,
        // generic error                  
        E_FAIL = 4,
    }
}
