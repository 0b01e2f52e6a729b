/*
 * Collection fixture for every "started system" test: it sets the working directory to the test
 * binaries so the relative Config paths resolve, creates the base services, then starts HitSystem
 * once before any test in the collection.
 */
using WelviMex.Hardware;
using WelviMex.Services;

namespace WelviMex.Tests;

public class StartedSystem
{
    public StartedSystem()
    {
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory);
        ServiceFactory.Instance.CreateBaseServices("");
        HitSystem.Instance.Start(null);
    }
}

[CollectionDefinition("started system")]
public class StartedSystemCollection : ICollectionFixture<StartedSystem>
{
}
