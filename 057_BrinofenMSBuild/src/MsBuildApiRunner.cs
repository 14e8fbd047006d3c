using System;
using System.IO;
using System.Collections;
using Microsoft.Build;
using Microsoft.Build.BuildEngine;
using Microsoft.Build.Framework;
using System.Security.Permissions;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Brinofen.MSBuild {
    /// <summary>
    /// Provides MSBuild API style invocation of MsBuild tasks.
    /// </summary>
    /// <remarks>
    /// The build output is written to the file build.log, which is read back into the result.
    /// </remarks>
    /// <example>
    /// 
    /// How to use it:
    /// 
    /// <code lang="C#">
    /// <![CDATA[
    /// var properties = new Dictionary<string,string>();
    /// properties.Add("ProjectFile","buildtest.txt");
    /// 
    /// MsBuildApiResult result = MsBuildApiRunner.BuildProject("HelloWorld.msbuild",properties);
    /// foreach(var p in result.Properties){
    ///     Console.WriteLine(p.Key + "::" + p.Value);
    /// }
    /// Console.WriteLine(result.BuildOutput);
    /// Console.ReadLine();
    /// ]]>
    /// </code>
    /// </example>
    public class MsBuildApiRunner {

        #region Constructor

        /// <summary>
        /// Commences a build for the specified input project file with specified set of properties.
        /// 
        /// Properties are provided in a dictionary of with key being the property name and 
        /// the value being the required property value. For list or dictionary property types, 
        /// in the dictionary the properly formatted string value needs to be provided by the user.
        /// </summary>
        [System.STAThreadAttribute()]
        public static MsBuildApiResult BuildProject(string project, IDictionary<string, string> properties) {
            return BuildProject(project, (string[])null, properties);
        }
        /// <summary>
        /// Commences a build for the specified input project file with the specified set of targets and 
        /// properties.
        /// 
        /// The target name must match either a target in the MsBuild file,
        /// or a target exposed to the current project via an import. 
        /// 
        /// Properties are provided in a dictionary of with key being the property name and 
        /// the value being the required property value. For list or dictionary property types, 
        /// in the dictionary the properly formatted string value needs to be provided by the user.
        /// </summary>
        [System.STAThreadAttribute()]
        public static MsBuildApiResult BuildProject(string project, string[] targets, IDictionary<string, string> properties) {
            // Relative project paths and the build.log file both resolve against the current
            // directory, so the runner depends on the working directory of the calling process.
            Engine engine = new Engine(Environment.CurrentDirectory);

            //add the runtime dir to Engine.binpath (this needs to include the location .........msbin/4.X)
            engine.BinPath = RuntimeEnvironment.GetRuntimeDirectory();

            //Redirect output to flat file - otherwise
            //escape sequences to change color will be included in output.
            FileLogger logger = new FileLogger();
            // The log file name is fixed, so two builds running at the same time in one directory
            // overwrite each other's output.
            logger.Parameters = "LogFile=build.log";
            engine.RegisterLogger(logger);
            // Clearing first keeps properties from earlier calls out of this build; each call sets
            // up its own property bag.
            engine.GlobalProperties.Clear();
            //Add the properties to the globalproperty bag
            foreach (var pair in properties) {
                // Each value is passed as a string, so list or dictionary properties must already
                // be formatted by the caller.
                engine.GlobalProperties.SetProperty(pair.Key, pair.Value, true);
            }
            MsBuildApiResult result = new MsBuildApiResult();
            //Build the project
            result.Success = engine.BuildProjectFile(project, targets, engine.GlobalProperties);
            //get results
            logger.Shutdown();
            // The logger is shut down and unregistered before the file is read, so the log is
            // flushed and closed when ReadAllText opens it.
            engine.UnregisterAllLoggers();
            // Only the build log is returned; result.Properties is never filled here.
            result.BuildOutput = System.IO.File.ReadAllText("build.log");
            return result;
        }

        #endregion

    }
}
