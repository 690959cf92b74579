// Stand-in for System.Deployment (ClickOnce), whose Mono copy is empty. A program started here is
// never network-deployed: IsNetworkDeployed is false and CurrentDeployment throws, as on a
// plainly installed application.
using System;

namespace System.Deployment.Application
{
    public sealed class ApplicationDeployment
    {
        private ApplicationDeployment() { }

        public static bool IsNetworkDeployed { get { return false; } }

        public static ApplicationDeployment CurrentDeployment
        {
            get { throw new InvalidDeploymentException("Application is not installed."); }
        }

        public Uri ActivationUri { get { return null; } }
        public UpdateCheckInfo CheckForDetailedUpdate() { throw new InvalidOperationException("Application is not network deployed."); }
        public bool Update() { throw new InvalidOperationException("Application is not network deployed."); }
        public bool IsFileGroupDownloaded(string groupName) { return false; }
        public void DownloadFileGroup(string groupName) { throw new InvalidOperationException("Application is not network deployed."); }
    }

    public class UpdateCheckInfo
    {
        internal UpdateCheckInfo() { }
        /// <summary>
        /// UpdateAvailable and IsUpdateRequired are fixed at false here, while the framework class
        /// reports what the deployment server's manifest says.
        /// </summary>
        public bool UpdateAvailable { get { return false; } }
        public bool IsUpdateRequired { get { return false; } }
        public Version MinimumRequiredVersion { get { return null; } }
    }

    public class DeploymentException : SystemException
    {
        public DeploymentException(string message) : base(message) { }
    }

    public class InvalidDeploymentException : DeploymentException
    {
        public InvalidDeploymentException(string message) : base(message) { }
    }

    public class DeploymentDownloadException : DeploymentException
    {
        public DeploymentDownloadException(string message) : base(message) { }
    }
}
