' log4net reads its configuration from the log4net section of the application's .config file.
<Assembly: log4net.Config.XmlConfigurator()>
