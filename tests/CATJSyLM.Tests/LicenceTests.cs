/*
 * Checks that a licence manager made from null fails to initialize yet still opens a context, in
 * which requesting or checking a product fails, and that the factory's DSLUM manager also refuses
 * a request.
 */
using com.quavanex.catjsystem.catjsylm;
using Xunit;

namespace CATJSyLM.Tests
{
    public class LicenceTests
    {
        [Fact]
        public void NoProductIsAuthorizedWithoutALicence()
        {
            CATLM lm = CATLM.Make(null);
            Assert.ThrowsAny<System.Exception>(() => lm.initialize());
            CATLMContext context = lm.openContext();
            Assert.Throws<CATLMException>(() => lm.request(context, "InternalDS.prd"));
            Assert.False(lm.isProductAuthorized(context, "InternalDS.prd"));
            Assert.Throws<CATLMException>(() => InternalLMFactory.getLM(InternalLMFactory.DSLUM_LM, 1000, false).request(1));
        }
    }
}
