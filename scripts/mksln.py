#!/usr/bin/env python3
"""Writes CITAD.sln (to stdout) from the project paths given as arguments."""
import sys, uuid
CS, VB = '{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}', '{F184B08F-C81C-45F6-A57F-5ABD9991F28F}'
out = ['', 'Microsoft Visual Studio Solution File, Format Version 12.00', '# Visual Studio Version 17',
       'VisualStudioVersion = 17.0.31903.59', 'MinimumVisualStudioVersion = 10.0.40219.1']
ids = []
for p in sys.argv[1:]:
    g = '{%s}' % str(uuid.uuid5(uuid.NAMESPACE_URL, p)).upper()
    name = p.rsplit('/', 1)[-1].rsplit('.', 1)[0]
    out += ['Project("%s") = "%s", "%s", "%s"' % (VB if p.endswith('.vbproj') else CS, name, p.replace('/', '\\'), g), 'EndProject']
    ids.append(g)
out += ['Global', '\tGlobalSection(SolutionConfigurationPlatforms) = preSolution', '\t\tDebug|Any CPU = Debug|Any CPU',
        '\tEndGlobalSection', '\tGlobalSection(ProjectConfigurationPlatforms) = postSolution']
for g in ids:
    out += ['\t\t%s.Debug|Any CPU.ActiveCfg = Debug|Any CPU' % g, '\t\t%s.Debug|Any CPU.Build.0 = Debug|Any CPU' % g]
out += ['\tEndGlobalSection', 'EndGlobal', '']
sys.stdout.write('\r\n'.join(out))
