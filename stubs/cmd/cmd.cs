// Stand-in for Windows' cmd.exe (a host program that Linux lacks), named by ComSpec. It takes
// "/c <command>" and appends the command line to the file named by CMD_LOG. A
// "reg add <KEY> /v <name> /t REG_DWORD|REG_SZ /d <data> /f" also writes the value to Mono's
// registry; every other command (schtasks, DISM, lodctr, fbwfmgr, pnputil, msiexec, shutdown,
// start, the BIOS tool) only succeeds.
using System;
using System.IO;
using System.Linq;
using Microsoft.Win32;

static class Cmd
{
    static int Main(string[] args)
    {
        string[] words = args.Skip(1).ToArray();
        string line = string.Join(" ", words.Select(word => word == "" || word.Contains(" ") ? "\"" + word + "\"" : word));
        File.AppendAllText(Environment.GetEnvironmentVariable("CMD_LOG"), line + Environment.NewLine);

        if (words.Length > 2 && words[0] == "reg" && words[1] == "add")
        {
            string name = Option(words, "/v"), data = Option(words, "/d");
            if (Option(words, "/t") == "REG_DWORD")
            {
                Registry.SetValue(words[2], name, int.Parse(data), RegistryValueKind.DWord);
            }
            else
            {
                Registry.SetValue(words[2], name, data, RegistryValueKind.String);
            }
        }
        return 0;
    }

    static string Option(string[] words, string option)
    {
        return words[Array.IndexOf(words, option) + 1];
    }
}
