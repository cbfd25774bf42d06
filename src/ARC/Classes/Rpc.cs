using DiscordRPC;

namespace ARC.Classes
{
    /// <summary>
    /// Wraps the Discord rich presence client. Without a running Discord the client keeps its
    /// presence locally and goes on trying to connect.
    /// </summary>
    public class Rpc
    {
        const string ApplicationId = "1000000000000000000";

        public DiscordRpcClient Client { get; } = new DiscordRpcClient(ApplicationId);

        public void Initialize() => Client.Initialize();

        public void Deinitialize() => Client.Deinitialize();
    }
}
